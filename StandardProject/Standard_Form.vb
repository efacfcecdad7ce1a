' Edits one directory user, named by an LDAP path on the command line. Data_Load shows its cn,
' last logon, password change, employeeNumber and altSecurityIdentities entries, and Data_Save
' writes the edited employeeNumber and list back. GetCertFile runs on a worker thread. It fetches
' a certificate from an external LDAP server by personal code and turns the certificate's issuer
' and subject into an "X509:<I>...<S>..." mapping line. The bulk path walks users under a
' container on another worker thread and writes such mappings directly. The Functionality field
' picks which controls are visible and whether mappings replace or extend existing ones. The small
' InvokeRequired helpers move control updates from worker threads onto the UI thread.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Friend Class Standard_Form
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Fixed at "Light" in the code shown. It switches control visibility, list handling in
	''' GetCertFile, and whether bulk writes replace (Light) or append (Pro) mappings.
	''' </summary>
	Dim Functionality As String = "Light"
	''' <summary>
	''' Filled from the command line in Standard_Form_Load. sItemDN is the bind path reused by
	''' Data_Load, Data_Save and GetCertFile.
	''' </summary>
	Dim sItemDN, sItemType As Object
	''' <summary>
	''' Temporary .cer path for the single-user lookup.
	''' </summary>
	Dim certLocation As String
	''' <summary>
	''' Set by GetCertFile on the worker thread and read by ListBoxItemAddCertString on the UI
	''' thread. The synchronous Invoke there makes sure the value is already set when it is read.
	''' </summary>
	Dim certString As String
   ''' <summary>
   ''' Worker running Find_AD_Users for the bulk run.
   ''' </summary>
   Dim trd As Threading.Thread
   ''' <summary>
   ''' Worker running GetCertFile for the single-user lookup.
   ''' </summary>
   Dim trd1 As Threading.Thread
	''' <summary>
	''' "Show" or "Hide". It is kept in a field because Show_Hide_AllUsers_Labels re-queues itself
	''' without arguments and reads the action when the queued call runs.
	''' </summary>
	Dim Show_Hide_AllUsers_Labels_Action As String = "Hide"
	''' <summary>
	''' Bulk counters shown by RefreshCounters. They are zeroed by Load_AD_Structure and the bulk
	''' button, and incremented on the worker thread.
	''' </summary>
	Dim iUsersNumber As Integer = 0
	Dim iPersonalCodesNumber  As Integer = 0
	Dim iCertsAddedNumber  As Integer = 0

   ''' <summary>
   ''' Controls are set up before parsing so Light/Pro visibility is in place before any data is
   ''' loaded.
   ''' </summary>
   Private Sub Standard_Form_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
      SetControlsByFunctionality()
		If Microsoft.VisualBasic.Left(VB.Command, 1) = """" Then
			Dim sItemSplit As Object
			sItemSplit = Split(VB.Command, """", 3)
			sItemDN = sItemSplit(1)
			sItemType = Trim(sItemSplit(2))
		Else
			Dim sItemSplit As Object
			' The two added spaces make sure item 1 exists even on an empty command line: ""
			' becomes "", "", "", so both values are empty strings instead of an index error.
			sItemSplit = Split(VB.Command & "  ", " ")
			sItemDN = sItemSplit(0)
			sItemType = sItemSplit(1)
		End If

		If Microsoft.VisualBasic.Left(sItemDN, 7) <> "LDAP://" Then
			sItemDN = "LDAP://dc1.corp.example/CN=Test User,OU=Testing,OU=Company,OU=Users,OU=Org,DC=corp,DC=example"
			sItemType = "user"
		End If

		' Only the exact lowercase type "user" is accepted; any other type shows the message and
		' closes the form.
		If sItemType <> "user" Then
			MsgBox("INVALID OR EMPTY TYPE: " & sItemType)
			Me.Close()
		End If
      tab_main.SelectedTab = _tab_main_TabPage1
      Data_Load()
   End Sub

   ''' <summary>
   ''' Under On Error Resume Next, a statement that fails is skipped. An unreadable attribute
   ''' therefore leaves its control unchanged instead of stopping the load.
   ''' </summary>
   Private Sub Data_Load()
		On Error Resume Next
		Dim objParty As Object
		' ADSI bind through the LDAP moniker; every field below is read from this object.
		objParty = GetObject(CStr(sItemDN))
		If objParty.cn = "" Then
			MsgBox("Object has been Moved, Renamed, Or Deleted", MsgBoxStyle.Exclamation + MsgBoxStyle.MsgBoxSetForeground, "FAILED TO BIND")
			Me.Close()
      End If
      Me._tab_main_TabPage1.Text = objParty.cn
      Me.Text = "ID-login Util - " & objParty.cn

		Me.text_ldapPath.Text = objParty.distinguishedName
		Dim lastLogonTimestamp As Object = objParty.lastLogonTimestamp
		' lastLogonTimestamp counts 100 ns ticks since 1 Jan 1601. Dividing by 600000000 gives
		' minutes, and dividing again by 1440 gives days. For example, 864000000000 ticks is 1440
		' minutes, which is 1 day, so the result is 2 Jan 1601. LowPart is signed; the mask reads it
		' as the unsigned low 32 bits.
		Dim dtmDate As Object = lastLogonTimestamp.HighPart * (2 ^ 32) + (lastLogonTimestamp.LowPart And &HFFFFFFFFL)
		dtmDate = dtmDate / 600000000
		dtmDate = dtmDate / 1440
		dtmDate = DateAdd(DateInterval.Day, dtmDate, #1/1/1601#)
      Call lastLogonTimestamp.dispose()
		' A zero timestamp becomes 0 days and lands exactly on 1 Jan 1601, so that date is shown
		' as Unknown instead of as a real logon.
		If CStr(dtmDate) = "" Then
			dtmDate = "Never"
		ElseIf dtmDate = "01/01/1601" Then 
			dtmDate = "Unknown"
		End If
		Me.text_lastLogonTimestamp.Text = dtmDate
		' PasswordLastChanged gets the same Never/Unknown handling. Real dates are rebuilt as date
		' plus time text.
		dtmDate = objParty.PasswordLastChanged
		If CStr(dtmDate) = "" Then
			dtmDate = "Never"
		ElseIf dtmDate = "01/01/1601" Then 
			dtmDate = "Unknown"
		Else
			dtmDate = DateValue(dtmDate) & " " & TimeValue(dtmDate)
		End If
		Me.text_passwordLastChanged.Text = dtmDate

		' Index 0 of the control array is the box whose TextChanged and KeyPress handlers appear
		' further down.
		Me.text_employeeNumber(0).Text = objParty.employeeNumber

		' Clearing first keeps Apply's save-then-reload from doubling the entries.
		Me.listBox.Items.Clear()

		For Each bitem As Object In objParty.GetEx("altSecurityIdentities")
			Me.listBox.Items.Add(bitem)
		Next
      ' This must follow the employeeNumber assignment, because that assignment fires TextChanged,
      ' which enables Apply.
      button_apply.Enabled = False

      ' Each load also starts a fresh asynchronous tree load for the bulk tab.
      Load_AD_Structure()

      Call objParty.dispose()

   End Sub


   ''' <summary>
   ''' Rebinds by sItemDN and writes the form's values back; errors are collected in Err and
   ''' reported once at the end.
   ''' </summary>
   Private Sub Data_Save()
      Dim i As Integer = 0
		Dim aMapping(0) As Object
      Dim aMappings(0) As String
      Dim bFirstWritten As Boolean = False

		On Error Resume Next
		Dim objParty As Object
		objParty = GetObject(CStr(sItemDN))
		If objParty.cn = "" Then
			MsgBox("Object has been Moved, Renamed, Or Deleted", MsgBoxStyle.Exclamation + MsgBoxStyle.MsgBoxSetForeground, "FAILED TO BIND")
			Me.Close()
		End If
      
		If Len(Me.text_employeeNumber(0).Text) = 0 Then
			' PutEx control code 1 clears the attribute, so an empty box removes employeeNumber
			' instead of storing an empty value.
			objParty.PutEx(1, "employeeNumber", vbNull)
		Else
			objParty.employeeNumber = Me.text_employeeNumber(0).Text
		End If
      ' Copies the list into aMappings, which holds exactly Items.Count entries. With an empty list
      ' it keeps its single unused slot and is never read.
      For i = 0 To listBox.Items.Count - 1
         If Not bFirstWritten Then
            bFirstWritten = True
            ReDim Preserve aMappings(0)
            aMappings(UBound(aMappings)) = listBox.Items(i)

         Else
            ReDim Preserve aMappings(UBound(aMappings) + 1)
            aMappings(UBound(aMappings)) = listBox.Items(i)
         End If
      Next
		' The attribute is cleared, then written again item by item. The first item uses code 2
		' (replace) and later ones code 3 (append). For the list "a","b" this gives clear, replace
		' ["a"], SetInfo, append ["b"], SetInfo.
		objParty.PutEx(1, "altSecurityIdentities", vbNull)
      bFirstWritten = False
      For i = 0 To listBox.Items.Count - 1
         ' PutEx expects an array of values, so each mapping is passed in a one-slot array.
         aMapping(0) = aMappings(i)
         If Not bFirstWritten Then
            bFirstWritten = True
			objParty.PutEx(2, "altSecurityIdentities", aMapping)
         Else
			objParty.PutEx(3, "altSecurityIdentities", aMapping)
         End If
         objParty.SetInfo()
      Next i
      ' This final commit also stores the clear and the employeeNumber change when the list is
      ' empty and the loop never ran.
      objParty.SetInfo()
      ' Access denied has its own message; any other failure during saving is reported with its
      ' description.
      If Err.Number = -2147024891 Then
         MsgBox("Unable to Save Changes", MsgBoxStyle.Exclamation + MsgBoxStyle.MsgBoxSetForeground, "ACCESS DENIED")
      ElseIf Err.Number <> 0 Then
         MsgBox("Unable to Save Changes: " & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.MsgBoxSetForeground, "FAILED TO SAVE")
      End If

   End Sub 

   Private Sub button_ok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles button_ok.Click
      ' Saves before closing; save errors are shown, but the form still closes.
      Data_Save()
      Me.Close()
   End Sub

   Private Sub button_cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles button_cancel.Click
      Me.Close()
   End Sub

	Private Sub button_apply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles button_apply.Click
		' Reloading after saving shows what the directory actually holds, and disables Apply
		' again.
		Data_Save()
		Data_Load()
	End Sub

   ''' <summary>
   ''' Called from the GetCertFile worker thread. BeginInvoke queues the call on the UI thread
   ''' without waiting.
   ''' </summary>
   Public Sub EnableBut_LaadiSert()
      If but_LaadiSert.InvokeRequired Then
         but_LaadiSert.BeginInvoke(New MethodInvoker(AddressOf EnableBut_LaadiSert))
      Else
         but_LaadiSert.Enabled = True
      End If
   End Sub

   Private Sub but_LaadiSert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles but_LaadiSert.Click
      ' The button stays disabled until GetCertFile finishes and re-enables it, so only one lookup
      ' runs at a time.
      but_LaadiSert.Enabled = False
      ShowProgressBar2Marquee()
      ' The lookup runs on a background thread so the form stays responsive during the network
      ' query.
      trd1 = New Threading.Thread(AddressOf GetCertFile)
      trd1.IsBackground = True
      trd1.Start()
      ' Apply is enabled as soon as the lookup starts, before any mapping has been added.
      button_apply.Enabled = True

   End Sub
	Public Sub Standard_Form_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

		' Closes every open form, then End stops the process, including any worker thread still
		' running.
		For Each frm As Form In My.Application.OpenForms
			frm.Close()
      Next
      End
   End Sub
   ''' <summary>
   ''' Runs on trd1. It may change the list only through the Invoke helpers below, in the order
   ''' clear then add.
   ''' </summary>
   Public Sub GetCertFile()

      Dim fQuery As New CDOCLib.LDAPQuery
      Dim cert_filter As String
      Dim searchBase As String
		Dim entry_no As Short
		Dim cert As System.Security.Cryptography.X509Certificates.X509Certificate
		Dim issuers, subjects As String 
		Dim name_quote As String
		Dim subjects_sep As String 
		Dim separator As String 
		Dim name_quote_pos As Integer
		Dim subjects_head As String 
      Dim i As Integer
      Dim sItemSplit() As String
      ' Wildcards on both sides match any serialNumber containing the typed code: "123" gives
      ' "(&(serialNumber=*123*))".
      cert_filter = "(&(serialNumber=*" & Me.text_employeeNumber(0).Text & "*))"
		entry_no = 0
		Dim retVal As Integer

		searchBase = "c=EE"
		Dim serv As String
		Dim port As Short
		serv = "ldap.sk.ee"
		port = 389

      Dim objParty As Object
      objParty = GetObject(CStr(sItemDN))
		If objParty.cn = "" Then
			MsgBox("Object has been Moved, Renamed, Or Deleted", MsgBoxStyle.Exclamation, "FAILED TO BIND")
			Me.Close()
		End If
      ' The file is named after the bound user's cn in the TEMP folder. Whether the lookup
      ' succeeded is judged only by whether this file exists afterwards.
      certLocation = Environ("TEMP") & "\" & objParty.cn & ".cer"
		retVal = fQuery.Connect(serv, port, 20)
		retVal = fQuery.GetCertificate(cert_filter, searchBase, certLocation, entry_no)
      fQuery.Disconnect()

      If My.Computer.FileSystem.FileExists(certLocation) Then

         ' The certificate is read into memory first, so the temporary file can be deleted at
         ' once.
         cert = System.Security.Cryptography.X509Certificates.X509Certificate.CreateFromCertFile(certLocation)
         My.Computer.FileSystem.DeleteFile(certLocation)
         issuers = cert.Issuer
         subjects = cert.Subject
         name_quote = """"
         separator = ","
         subjects_sep = "|"
			' Only the first two commas after the first quote are changed to "|", shielding them
			' from the split below. Replace with a start position returns only the text from that
			' position, so the part before the quote is added back. For CN="B,A,1", O=X, C=Y this
			' gives CN="B|A|1", O=X, C=Y.
			name_quote_pos = InStr(subjects, name_quote, CompareMethod.Text)
			subjects_head = Microsoft.VisualBasic.Left(subjects, name_quote_pos - 1)
			subjects = subjects_head & Replace(subjects, separator, subjects_sep, name_quote_pos, 2, CompareMethod.Text)
         ' The parts are joined in reverse order, trimmed, and the trailing comma is dropped, then
         ' "|" turns back into commas. The example becomes C=Y,O=X,CN="B,A,1".
         sItemSplit = Split(subjects, separator, -1, CompareMethod.Text)
         subjects = ""
         For i = 1 To sItemSplit.Length
            subjects = subjects & Trim(sItemSplit(sItemSplit.Length - i)) & separator
         Next
         subjects = Microsoft.VisualBasic.Left(subjects, Len(subjects) - 1)
         subjects = Replace(subjects, subjects_sep, separator)
         ' The issuer is reversed the same way but without quote protection: CN=I, O=X, C=Y
         ' becomes C=Y,O=X,CN=I.
         sItemSplit = Split(issuers, separator, -1, CompareMethod.Text)
         issuers = ""
			For i = 1 To sItemSplit.Length
				issuers = issuers & Trim(sItemSplit(sItemSplit.Length - i)) & separator
         Next
         issuers = Microsoft.VisualBasic.Left(issuers, Len(issuers) - 1)
         ' Issuer and subject go into one mapping line, e.g.
         ' X509:<I>C=Y,O=X,CN=I<S>C=Y,O=X,CN="B,A,1".
         certString = "X509:<I>" & issuers & "<S>" & subjects
         ' Pro adds the mapping to the existing entries; Light clears the list first, so only the
         ' fetched mapping remains.
         Select Case Functionality
            Case "Pro"
               ListBoxItemAddCertString()
            Case "Light"
               ListBoxItemClear()
               ListBoxItemAddCertString()
         End Select
      Else
			MsgBox("Unable to bring certificate for this personal code: " & text_employeeNumber(0).Text,  MsgBoxStyle.Critical)
      End If

      ' Both the success and failure paths end here, restoring the bar and the button.
      ShowProgressBar2Block()
      EnableBut_LaadiSert()
   End Sub

   ''' <summary>
   ''' Invoke waits for the UI thread, so the clear is done before the next add is queued.
   ''' </summary>
   Public Sub ListBoxItemClear()

      If listBox.InvokeRequired Then
         listBox.Invoke(New MethodInvoker(AddressOf ListBoxItemClear))
      Else
         listBox.Items.Clear()
      End If
   End Sub

   ''' <summary>
   ''' Also synchronous, so certString is read before the worker can change it again.
   ''' </summary>
   Public Sub ListBoxItemAddCertString()

      If listBox.InvokeRequired Then
         listBox.Invoke(New MethodInvoker(AddressOf ListBoxItemAddCertString))
      Else
         listBox.Items.Add(certString)
      End If
   End Sub

   ''' <summary>
   ''' Registers a COM library from a network path with regsvr32. /s suppresses its dialogs.
   ''' </summary>
   Public Sub Register_DLL()

      Process.Start("regsvr32", " /s \\corp.example\sysvol\corp.example\scripts\CDoc.dll")

   End Sub

   Private Sub RemoveSelected_Click(sender As System.Object, e As System.EventArgs) Handles RemoveSelected.Click

      ' Removes the highlighted mapping only from the list; the directory changes on OK or Apply.
      listBox.Items.Remove(listBox.SelectedItem)
      button_apply.Enabled = True
   End Sub

   Private Sub _text_employeeNumber_0_TextChanged(sender As System.Object, e As System.EventArgs) Handles _text_employeeNumber_0.TextChanged
      button_apply.Enabled = True
      ' Fewer than 11 characters shows red. The bulk path likewise looks up only employee numbers
      ' exactly 11 long.
      If Len(Me._text_employeeNumber_0.Text) < 11 Then
         Me._text_employeeNumber_0.ForeColor = System.Drawing.Color.Red
      Else
         Me._text_employeeNumber_0.ForeColor = System.Drawing.Color.Black
      End If
   End Sub

   ''' <summary>
   ''' Reloads the directory tree from the forest root.
   ''' </summary>
   Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

      Load_AD_Structure()
   End Sub

   ''' <summary>
   ''' Resets the bulk counters and hides their labels. It then reads the root domain naming context
   ''' from rootDSE and starts an asynchronous tree load; AdTreeView1_LoadCompleted stops the
   ''' marquee.
   ''' </summary>
   Public Sub Load_AD_Structure()
      iUsersNumber = 0
      iPersonalCodesNumber = 0
      iCertsAddedNumber = 0
      Show_Hide_AllUsers_Labels_Action = "Hide"
      Show_Hide_AllUsers_Labels()
      RefreshCounters()

      Dim rootDSE As ActiveDs.IADs
      Dim rootDomainNamingContext As Object

      rootDSE = GetObject("LDAP://rootDSE")
      rootDomainNamingContext = rootDSE.Get("RootDomainNamingContext")
      ShowProgressBarMarquee()
      Me.AdTreeView1.LoadDirectoryObjectsAsync("LDAP://" & rootDomainNamingContext)
      ' Light enables bulk at once, because the tree is hidden and its first node is selected on
      ' load. Pro waits for AdTreeView1_AfterSelect.
      Select Case Functionality
         Case "Pro"
            Button2_Bulk_Cert.Enabled = False
         Case "Light"
            Button2_Bulk_Cert.Enabled = True
      End Select

   End Sub

   Private Sub AdTreeView1_LoadCompleted(sender As System.Object, e As Cjwdev.ActiveDirectory.AdTreeViewLoadCompletedEventArgs) Handles AdTreeView1.LoadCompleted

      Select Case Functionality
         Case "Light"
            ' With the tree hidden in Light, selecting the first (root) node makes a bulk run
            ' start from the top.
            Me.AdTreeView1.SelectedNode = Me.AdTreeView1.Nodes(0)
         Case "Pro"

      End Select
      ShowProgressBarBlock()

   End Sub

   ''' <summary>
   ''' ProgressBar1 belongs to the tree load and bulk run. Each helper here reposts itself to the UI
   ''' thread when called from a worker.
   ''' </summary>
   Public Sub ShowProgressBarMarquee()
      If ProgressBar1.InvokeRequired Then
         ProgressBar1.BeginInvoke(New MethodInvoker(AddressOf ShowProgressBarMarquee))
      Else
         ProgressBar1.Style = ProgressBarStyle.Marquee
      End If
   End Sub

   ''' <summary>
   ''' ProgressBar2 belongs to the single-user lookup.
   ''' </summary>
   Public Sub ShowProgressBar2Marquee()
      If ProgressBar2.InvokeRequired Then
         ProgressBar2.BeginInvoke(New MethodInvoker(AddressOf ShowProgressBar2Marquee))
      Else
         ProgressBar2.Style = ProgressBarStyle.Marquee
      End If
   End Sub

   Public Sub ShowProgressBarBlock()
      If ProgressBar1.InvokeRequired Then
         ProgressBar1.BeginInvoke(New MethodInvoker(AddressOf ShowProgressBarBlock))
      Else
         ProgressBar1.Style = ProgressBarStyle.Blocks
      End If
   End Sub

   Public Sub ShowProgressBar2Block()
      If ProgressBar2.InvokeRequired Then
         ' This one waits with Invoke, unlike the other helpers, which queue with BeginInvoke.
         ProgressBar2.Invoke(New MethodInvoker(AddressOf ShowProgressBar2Block))
      Else
         ProgressBar2.Style = ProgressBarStyle.Blocks
      End If
   End Sub

   ''' <summary>
   ''' From a worker thread each of the three checks queues a full rerun on the UI thread. Each
   ''' rerun sets all three labels from the counter values at the time it runs.
   ''' </summary>
   Public Sub RefreshCounters()

      If Label_users_found_number.InvokeRequired Then
         Label_users_found_number.BeginInvoke(New MethodInvoker(AddressOf RefreshCounters))
      Else
         Label_users_found_number.Text = iUsersNumber.ToString
      End If
      If Label_personal_codes_number.InvokeRequired Then
         Label_personal_codes_number.BeginInvoke(New MethodInvoker(AddressOf RefreshCounters))
      Else
         Label_personal_codes_number.Text = iPersonalCodesNumber.ToString
      End If
       If Label_Certificates_Added_Number.InvokeRequired Then
         Label_Certificates_Added_Number.BeginInvoke(New MethodInvoker(AddressOf RefreshCounters))
      Else
         Label_Certificates_Added_Number.Text = iCertsAddedNumber.ToString
      End If
   End Sub

   Public Sub Show_Hide_AllUsers_Labels()
      ' The action is read from the field when the method runs, so a queued call follows whatever
      ' action is current at that moment.
      If Show_Hide_AllUsers_Labels_Action = "Show" Then
         If Label_Users_Found.InvokeRequired Then
            Label_Users_Found.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_Users_Found.Visible = True
         End If
         If Label_Personal_Codes.InvokeRequired Then
            Label_Personal_Codes.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_Personal_Codes.Visible = True
         End If
         If Label_Certs_Added.InvokeRequired Then
            Label_Certs_Added.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_Certs_Added.Visible = True
         End If
         If Label_users_found_number.InvokeRequired Then
            Label_users_found_number.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_users_found_number.Visible = True
         End If
         If Label_personal_codes_number.InvokeRequired Then
            Label_personal_codes_number.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_personal_codes_number.Visible = True
         End If
         If Label_Certificates_Added_Number.InvokeRequired Then
            Label_Certificates_Added_Number.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_Certificates_Added_Number.Visible = True
         End If
      Else
         If Label_Users_Found.InvokeRequired Then
            Label_Users_Found.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_Users_Found.Visible = False
         End If
         If Label_Personal_Codes.InvokeRequired Then
            Label_Personal_Codes.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_Personal_Codes.Visible = False
         End If
         If Label_Certs_Added.InvokeRequired Then
            Label_Certs_Added.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_Certs_Added.Visible = False
         End If
         If Label_users_found_number.InvokeRequired Then
            Label_users_found_number.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_users_found_number.Visible = False
         End If
         If Label_personal_codes_number.InvokeRequired Then
            Label_personal_codes_number.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_personal_codes_number.Visible = False
         End If
         If Label_Certificates_Added_Number.InvokeRequired Then
            Label_Certificates_Added_Number.BeginInvoke(New MethodInvoker(AddressOf Show_Hide_AllUsers_Labels))
         Else
            Label_Certificates_Added_Number.Visible = False
         End If

      End If


   End Sub

   ''' <summary>
   ''' Runs on trd with the path passed to Thread.Start. It looks for objects whose objectClass is
   ''' User under that path and handles each one in turn.
   ''' </summary>
   Public Sub Find_AD_Users(ByVal SearchStart As String)

      Dim entry_adUser As New DirectoryServices.DirectoryEntry(SearchStart)
      Dim search_adUser As New DirectoryServices.DirectorySearcher(entry_adUser)
      Dim results_adUser As DirectoryServices.SearchResultCollection
      Dim result_adUser As DirectoryServices.SearchResult

      With search_adUser
         .Filter = "(&(ObjectClass=User))"
      End With

      ' Light forces this box checked in SetControlsByFunctionality, so Light runs always search
      ' the whole subtree.
      If CheckBox1_Search_Subtree.Checked Then
         search_adUser.SearchScope = DirectoryServices.SearchScope.Subtree
      Else
         search_adUser.SearchScope = DirectoryServices.SearchScope.OneLevel
      End If

      results_adUser = search_adUser.FindAll()

      Show_Hide_AllUsers_Labels_Action = "Show"
      Show_Hide_AllUsers_Labels()

      ' Every result is counted as a user found, whether or not a certificate is later added.
      For Each result_adUser In results_adUser
         iUsersNumber = iUsersNumber + 1
         RefreshCounters()
         ' A directory error for one user, such as an unset employeeNumber or a refused write,
         ' skips that user instead of ending the program.
         Try
            Get_Cert_From_SK_Put_Cert_to_AD(result_adUser.Path)
         Catch ex As Runtime.InteropServices.COMException
         End Try
      Next result_adUser
      ' The searcher objects are disposed before the marquee stops, marking the end of the bulk
      ' run.
      results_adUser.Dispose()
      search_adUser.Dispose()
      entry_adUser.Dispose()
      ShowProgressBarBlock()

   End Sub


   ''' <summary>
   ''' Counters are zeroed before the node check, so a refused selection still resets the display.
   ''' </summary>
   Public Sub Button2_Bulk_Cert_Click(sender As System.Object, e As System.EventArgs) Handles Button2_Bulk_Cert.Click

      iUsersNumber = 0
      iPersonalCodesNumber = 0
      iCertsAddedNumber = 0
      RefreshCounters()

      ' Only Domain, Container or OrganizationalUnit nodes are accepted as a search root.
      If AdTreeView1.SelectedNode.AdObjectType <> Cjwdev.ActiveDirectory.AdObjectTypes.Domain And _
         AdTreeView1.SelectedNode.AdObjectType <> Cjwdev.ActiveDirectory.AdObjectTypes.Container And _
         AdTreeView1.SelectedNode.AdObjectType <> Cjwdev.ActiveDirectory.AdObjectTypes.OrganizationalUnit Then
         MsgBox("Please select from the following: " & vbCrLf & " - AD Root" & vbCrLf & " - Container" & vbCrLf & " - Organizational Unit", MsgBoxStyle.Information, "Warning!")
      Else
         trd = New Threading.Thread(AddressOf Find_AD_Users)
         trd.IsBackground = True
         ShowProgressBarMarquee()
         ' The selected node's distinguished name becomes an LDAP path for the worker.
         trd.Start("LDAP://" & AdTreeView1.SelectedNode.DistinguishedName.ToString)
      End If

   End Sub


   ''' <summary>
   ''' Bulk counterpart of GetCertFile. It binds by the given path and builds the mapping line the
   ''' same way. A COMException from any directory call here goes up to the Try in Find_AD_Users.
   ''' </summary>
   Public Sub Get_Cert_From_SK_Put_Cert_to_AD(ByVal sDistName As String)

      Dim fQuery As New CDOCLib.LDAPQuery
      Dim cert_filter As String
      Dim searchBase As String
		Dim entry_no As Short
		Dim cert As System.Security.Cryptography.X509Certificates.X509Certificate
		Dim issuers, subjects As String
		Dim name_quote As String
		Dim subjects_sep As String
		Dim separator As String
		Dim name_quote_pos As Integer
		Dim subjects_head As String
		Dim i As Integer
		Dim sItemSplit() As String
		' Not the form's fields, which the single-user lookup may be using at the same time.
		Dim certLocation As String
		Dim certString As String

		Dim retVal As Integer

      Dim serv As String
      Dim port As Short
      serv = "ldap.sk.ee"
      port = 389
		entry_no = 0
      searchBase = "c=EE"

      Dim objParty As Object
      objParty = GetObject(sDistName)
		If objParty.cn = "" Then
			MsgBox("Object has been Moved, Renamed, Or Deleted", MsgBoxStyle.Exclamation, "FAILED TO BIND")
			Me.Close()
      End If
      ' Only users whose stored employeeNumber is exactly 11 characters are counted as personal
      ' codes and looked up.
      If Len(objParty.employeenumber) = 11 Then

         cert_filter = "(&(serialNumber=*" & objParty.employeeNumber & "*))"
         iPersonalCodesNumber = iPersonalCodesNumber + 1
         RefreshCounters()
         certLocation = Environ("TEMP") & "\" & objParty.cn & ".cer"
			retVal = fQuery.Connect(serv, port, 20)
			retVal = fQuery.GetCertificate(cert_filter, searchBase, certLocation, entry_no)
         fQuery.Disconnect()
         If My.Computer.FileSystem.FileExists(certLocation) Then

            cert = System.Security.Cryptography.X509Certificates.X509Certificate.CreateFromCertFile(certLocation)
            My.Computer.FileSystem.DeleteFile(certLocation)
            issuers = cert.Issuer
            subjects = cert.Subject
            name_quote = """"
            separator = ","
            subjects_sep = "|"
			name_quote_pos = InStr(subjects, name_quote, CompareMethod.Text)
			subjects_head = Microsoft.VisualBasic.Left(subjects, name_quote_pos - 1)
			subjects = subjects_head & Replace(subjects, separator, subjects_sep, name_quote_pos, 2, CompareMethod.Text)
            sItemSplit = Split(subjects, separator, -1, CompareMethod.Text)
            subjects = ""
			For i = 1 To sItemSplit.Length
				subjects = subjects & Trim(sItemSplit(sItemSplit.Length - i)) & separator
            Next
            subjects = Microsoft.VisualBasic.Left(subjects, Len(subjects) - 1)
            subjects = Replace(subjects, subjects_sep, separator)
            sItemSplit = Split(issuers, separator, -1, CompareMethod.Text)
            issuers = ""
            For i = 1 To sItemSplit.Length
               issuers = issuers & Trim(sItemSplit(sItemSplit.Length - i)) & separator
            Next
            issuers = Microsoft.VisualBasic.Left(issuers, Len(issuers) - 1)
            certString = "X509:<I>" & issuers & "<S>" & subjects
            Dim aMapping(0) As Object
            aMapping(0) = certString

            ' Light clears the attribute and commits, then writes the single mapping, replacing
            ' every earlier mapping. Pro appends with code 3 and keeps existing ones.
            Select Case Functionality
               Case "Light"
                  objParty.PutEx(1, "altSecurityIdentities", Nothing)
                  objParty.SetInfo()
						objParty.PutEx(2, "altSecurityIdentities", aMapping)
               Case "Pro"
						objParty.PutEx(3, "altSecurityIdentities", aMapping)
            End Select

            objParty.SetInfo()
            ' Counts each user whose write returned without an exception.
            iCertsAddedNumber = iCertsAddedNumber + 1
         End If
         ' Runs after each user's lookup, whether or not a certificate file was found.
         RefreshCounters()
      End If

   End Sub

   Private Sub AdTreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles AdTreeView1.AfterSelect
      ' In Pro the bulk button stays disabled until a tree node is chosen.
      Me.Button2_Bulk_Cert.Enabled = True
   End Sub

   ''' <summary>
   ''' Light hides the tree, subtree box, reload and remove buttons, shows its notice labels and
   ''' forces subtree search. Pro reverses the visibility and leaves the checkbox at its designer
   ''' value.
   ''' </summary>
   Sub SetControlsByFunctionality()

      Select Case Functionality
         Case "Light"

            RemoveSelected.Visible = False
            AdTreeView1.Visible = False
            CheckBox1_Search_Subtree.Visible = False
            Button1.Visible = False
            Label_Allusers_Memo.Visible = True
            Label_MultiCertDeletion.Visible = True
            CheckBox1_Search_Subtree.Checked = True
            Label_Light_User_Warning.Visible = True
         Case "Pro"
            RemoveSelected.Visible = True
            AdTreeView1.Visible = True
            CheckBox1_Search_Subtree.Visible = True
            Button1.Visible = True
            Label_Allusers_Memo.Visible = False
            Label_MultiCertDeletion.Visible = False
            Label_Light_User_Warning.Visible = False

      End Select


   End Sub

   Private Sub _tab_main_TabPage2_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles _tab_main_TabPage2.Paint
      Select Case Functionality
         Case "Pro"

         Case "Light"
            ' Light draws a gray frame 262 by 180 pixels at 3,6 on the second tab; Pro draws
            ' nothing.
            e.Graphics.DrawRectangle(System.Drawing.Pens.Gray, 3, 6, 262, 180)
      End Select
   End Sub

   Private Sub _text_employeeNumber_0_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles _text_employeeNumber_0.KeyPress
      ' Code 8 is backspace; it passes through so the user can delete.
      If Asc(e.KeyChar) = 8 Then Exit Sub
      ' Digits and the period are kept; any other key has its character overwritten before the box
      ' receives it.
      If InStr("0123456789.", Chr(Asc(e.KeyChar))) = 0 Then
         e.KeyChar = ""
      End If
   End Sub

End Class
