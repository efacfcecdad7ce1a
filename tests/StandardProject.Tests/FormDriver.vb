' Test helper: started as its own process by the tests, it runs the program as a user starts it
' (My.Application's Main with this process's command line) and plays the steps of FORM_SCRIPT on
' the UI thread: "step;step;...". It prints what the form shows and every message box, which it
' closes. Steps: wait:tree, wait:cert, wait:bulk, show, tab:<page>, keys:<text> (< is backspace), click:<button>, select:<dn>, bulk:<path>.
Imports System.Reflection

''' <summary>
''' State shared by the timer ticks: steps holds the script still to play, started bounds the whole
''' run, bulkDone is the thread a bulk step starts, and clickPending holds back steps until a posted
''' click has run.
''' </summary>
Public Module FormDriver
    Private steps As New Queue(Of String)
    Private started As Date = Now
    Private bulkDone As Threading.Thread
    Private clickPending As Boolean

    Public Sub Main(ByVal args As String())
        ' FORM_SCRIPT must be set, or Split fails on Nothing; an empty script gives one empty
        ' step, which matches no case and is just dequeued.
        For Each s As String In Environment.GetEnvironmentVariable("FORM_SCRIPT").Split(";"c)
            steps.Enqueue(s)
        Next
        ' The timer is created before the program runs, so its ticks come on this UI thread once
        ' the program's Main starts the message loop.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
        ' NonPublic is included so a Friend Main is found too; Invoke returns only when the
        ' program's message loop ends.
        Dim app As Type = Assembly.Load("StandardProject").GetType("Standard_Project.My.MyApplication")
        app.GetMethod("Main", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Nothing, {args})
    End Sub

    Private Sub Print(ByVal line As String)
        Console.WriteLine(line)
        Console.Out.Flush()
    End Sub

    ''' <summary>
    ''' Searches nested controls and takes the first match; an unknown name throws, which Tick turns
    ''' into an ERROR line. Returning Object lets callers bind late to members such as Nodes or
    ''' Style.
    ''' </summary>
    Private Function Find(ByVal form As Form, ByVal name As String) As Object
        Return form.Controls.Find(name, True)(0)
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            PlayStep()
        Catch ex As Exception
            ' Newlines are replaced so the whole exception stays on one output line; exit code 3
            ' marks a failed step, 2 a timeout.
            Print("ERROR=" & ex.ToString().Replace(vbLf, " "))
            Environment.Exit(3)
        End Try
    End Sub

    Private Sub PlayStep()
        Dim form As Form = Nothing
        ' The list is copied because forms close while it is walked. Any visible form other than
        ' the main one is taken as a message box: it is printed, closed by a posted call and the
        ' tick ends, so steps do not run while a box is open.
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If open.GetType().Name = "Standard_Form" Then
                form = open
            ElseIf open.Visible Then
                Print("MSGBOX:" & open.Text & ":" & MessageText(open))
                open.BeginInvoke(New MethodInvoker(AddressOf open.Close))
                Return
            End If
        Next
        ' Checked before the script, so a wait step that never becomes ready ends the run after 60
        ' seconds with TIMEOUT and exit code 2.
        If (Now - started).TotalSeconds > 60 Then
            Print("TIMEOUT")
            Environment.Exit(2)
        End If
        ' Steps run only while the main form is visible and no posted click is outstanding; once
        ' the script is used up, ticks do nothing until the program ends.
        If form Is Nothing OrElse Not form.Visible OrElse steps.Count = 0 OrElse clickPending Then Return
        Dim [step] As String = steps.Peek()
        Dim argument As String = [step].Substring([step].IndexOf(":"c) + 1)
        Select Case [step].Split(":"c)(0)
            Case "wait"
                Dim ready As Boolean
                If argument = "tree" Then
                    ' The tree counts as loaded once it has nodes and ProgressBar1 is in the
                    ' Blocks style again.
                    ready = Find(form, "AdTreeView1").Nodes.Count > 0 AndAlso Find(form, "ProgressBar1").Style = ProgressBarStyle.Blocks
                ElseIf argument = "cert" Then
                    ready = Find(form, "but_LaadiSert").Enabled AndAlso Find(form, "ProgressBar2").Style = ProgressBarStyle.Blocks
                Else
                    ' This wait needs an earlier bulk step to have started the thread; without one
                    ' it never becomes ready and the run times out.
                    ready = bulkDone IsNot Nothing AndAlso Not bulkDone.IsAlive
                End If
                If Not ready Then Return
            Case "show"
                Show(form)
            Case "keys"
                Dim box As TextBox = Find(form, "_text_employeeNumber_0")
                ' The caret goes to the end so characters append; each < sends code 8, which
                ' deletes the last character, so "<3" replaces the last digit with 3.
                box.SelectionStart = box.TextLength
                For Each key As Char In argument
                    Send(box, If(key = "<"c, 8, AscW(key)))
                Next
            Case "tab"
                Find(form, "tab_main").SelectedTab = Find(form, argument)
            Case "click"
                ' Posted, so that a message box the click opens does not hold up this timer.
                Dim button As Button = Find(form, argument)
                ' Set before posting so the next tick does not play the following step early;
                ' cleared inside the posted call just before PerformClick, so if the click opens a
                ' modal box, later ticks still run and can close it.
                clickPending = True
                form.BeginInvoke(New MethodInvoker(Sub()
                                                       clickPending = False
                                                       button.PerformClick()
                                                   End Sub))
            Case "select"
                Dim tree As TreeView = Find(form, "AdTreeView1")
                ' Compares DistinguishedName exactly, case included, over every node; First throws
                ' when none matches, ending the run with an ERROR line.
                tree.SelectedNode = AllNodes(tree.Nodes).First(Function(n) n.DistinguishedName = argument)
            Case "bulk"
                ' Find_AD_Users is invoked by reflection on a thread of its own, so the UI thread
                ' stays free for the form and any box it shows; wait:bulk watches this thread.
                bulkDone = New Threading.Thread(Sub() form.GetType().GetMethod("Find_AD_Users").Invoke(form, {argument}))
                bulkDone.Start()
        End Select
        steps.Dequeue()
    End Sub

    ' Types a character as the keyboard does, with the WM_CHAR message the text box handles.
    Private Sub Send(ByVal box As TextBox, ByVal code As Integer)
        ' WndProc is protected, so it is reached by reflection; &H102 is the WM_CHAR message
        ' number and the character code goes in wParam.
        Dim args As Object() = {Message.Create(box.Handle, &H102, New IntPtr(code), IntPtr.Zero)}
        GetType(TextBox).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(box, args)
    End Sub

    Private Function AllNodes(ByVal nodes As TreeNodeCollection) As IEnumerable(Of Object)
        ' Flattens the tree depth first, each node before its children, as Object so callers read
        ' DistinguishedName late-bound.
        Return nodes.Cast(Of TreeNode)().SelectMany(Function(n) {CObj(n)}.Concat(AllNodes(n.Nodes)))
    End Function

    ' Mono's message box keeps its text in a private field.
    Private Function MessageText(ByVal box As Form) As String
        For Each field As FieldInfo In box.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            ' The first non-public String field whose name contains "text" is taken, so the result
            ' follows the field order of Mono's message box; with none found the text is empty.
            If field.FieldType Is GetType(String) AndAlso field.Name.Contains("text") Then Return CStr(field.GetValue(box))
        Next
        Return ""
    End Function

    Private Sub Show(ByVal form As Form)
        ' Each line is NAME=value so Harness.Value and Values can pick lines by prefix; LIST
        ' repeats once per list item.
        Print("TITLE=" & form.Text)
        Print("TAB=" & Find(form, "_tab_main_TabPage1").Text)
        Dim box As TextBox = Find(form, "_text_employeeNumber_0")
        Print("CODE=" & box.Text)
        Print("CODECOLOR=" & box.ForeColor.Name)
        For Each item As Object In Find(form, "listBox").Items
            Print("LIST=" & CStr(item))
        Next
        For Each name As String In {"text_ldapPath", "text_lastLogonTimestamp", "text_passwordLastChanged", "Label_Allusers_Memo", "Label_users_found_number", "Label_personal_codes_number", "Label_Certificates_Added_Number"}
            Print(name & "=" & Find(form, name).Text)
        Next
        For Each name As String In {"button_apply", "but_LaadiSert", "Button2_Bulk_Cert"}
            Print(name & ".Enabled=" & Find(form, name).Enabled)
        Next
        Print("Label_Allusers_Memo.Visible=" & CType(Find(form, "Label_Allusers_Memo"), Control).Visible)
        Print("ProgressBar1=" & Find(form, "ProgressBar1").Style.ToString())
        Print("ProgressBar2=" & Find(form, "ProgressBar2").Style.ToString())
        Dim page As Control = Find(form, "_tab_main_TabPage2")
        Using picture As New Drawing.Bitmap(page.Width, page.Height)
            page.DrawToBitmap(picture, New Drawing.Rectangle(0, 0, page.Width, page.Height))
            ' The pixel at (3, 100) of the second tab page tells whether the gray frame is drawn
            ' there; FRAME is True only on an exact ARGB match with Gray.
            Print("FRAME=" & picture.GetPixel(3, 100).ToArgb().Equals(Drawing.Color.Gray.ToArgb()))
        End Using
        Dim selected As Object = Find(form, "AdTreeView1").SelectedNode
        ' SELECTED is empty when no node is selected.
        Print("SELECTED=" & If(selected Is Nothing, "", selected.DistinguishedName))
    End Sub
End Module
