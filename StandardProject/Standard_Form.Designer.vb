<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Standard_Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents button_apply As System.Windows.Forms.Button
	Public WithEvents button_cancel As System.Windows.Forms.Button
	Public WithEvents button_ok As System.Windows.Forms.Button
	Public WithEvents text_lastLogonTimestamp As System.Windows.Forms.TextBox
	Public WithEvents text_ldapPath As System.Windows.Forms.TextBox
	Public WithEvents text_passwordLastChanged As System.Windows.Forms.TextBox
	Public WithEvents label_lastLogonTimestamp As System.Windows.Forms.Label
	Public WithEvents label_ldapPath As System.Windows.Forms.Label
	Public WithEvents label_passwordLastChanged As System.Windows.Forms.Label
	Public WithEvents _tab_main_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents _text_employeeNumber_0 As System.Windows.Forms.TextBox
	Public WithEvents but_LaadiSert As System.Windows.Forms.Button
	Public WithEvents _tab_main_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents text_altSecurityIdentities As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents text_employeeNumber As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents text_extensionAttribute As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Standard_Form))
Me.button_apply = New System.Windows.Forms.Button
Me.button_cancel = New System.Windows.Forms.Button
Me.button_ok = New System.Windows.Forms.Button
Me.tab_main = New System.Windows.Forms.TabControl
Me._tab_main_TabPage1 = New System.Windows.Forms.TabPage
Me.Label_MultiCertDeletion = New System.Windows.Forms.Label
Me.ProgressBar2 = New System.Windows.Forms.ProgressBar
Me.RemoveSelected = New System.Windows.Forms.Button
Me.listBox = New System.Windows.Forms.ListBox
Me.Label1 = New System.Windows.Forms.Label
Me.Label2 = New System.Windows.Forms.Label
Me._text_employeeNumber_0 = New System.Windows.Forms.TextBox
Me.but_LaadiSert = New System.Windows.Forms.Button
Me._tab_main_TabPage2 = New System.Windows.Forms.TabPage
Me.Label_Light_User_Warning = New System.Windows.Forms.Label
Me.Label_Allusers_Memo = New System.Windows.Forms.Label
Me.Label_Certificates_Added_Number = New System.Windows.Forms.Label
Me.Label_personal_codes_number = New System.Windows.Forms.Label
Me.Label_users_found_number = New System.Windows.Forms.Label
Me.Label_Certs_Added = New System.Windows.Forms.Label
Me.Label_Personal_Codes = New System.Windows.Forms.Label
Me.Label_Users_Found = New System.Windows.Forms.Label
Me.Button2_Bulk_Cert = New System.Windows.Forms.Button
Me.CheckBox1_Search_Subtree = New System.Windows.Forms.CheckBox
Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
Me.AdTreeView1 = New Cjwdev.ActiveDirectory.AdTreeView
Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
Me.Button1 = New System.Windows.Forms.Button
Me._tab_main_TabPage4 = New System.Windows.Forms.TabPage
Me.text_lastLogonTimestamp = New System.Windows.Forms.TextBox
Me.text_ldapPath = New System.Windows.Forms.TextBox
Me.text_passwordLastChanged = New System.Windows.Forms.TextBox
Me.label_lastLogonTimestamp = New System.Windows.Forms.Label
Me.label_ldapPath = New System.Windows.Forms.Label
Me.label_passwordLastChanged = New System.Windows.Forms.Label
Me.text_altSecurityIdentities = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
Me.text_employeeNumber = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
Me.text_extensionAttribute = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
Me.tab_main.SuspendLayout()
Me._tab_main_TabPage1.SuspendLayout()
Me._tab_main_TabPage2.SuspendLayout()
Me._tab_main_TabPage4.SuspendLayout()
CType(Me.text_altSecurityIdentities, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.text_employeeNumber, System.ComponentModel.ISupportInitialize).BeginInit()
CType(Me.text_extensionAttribute, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'button_apply
'
Me.button_apply.BackColor = System.Drawing.SystemColors.Control
Me.button_apply.Cursor = System.Windows.Forms.Cursors.Default
Me.button_apply.Enabled = False
Me.button_apply.ForeColor = System.Drawing.SystemColors.ControlText
Me.button_apply.Location = New System.Drawing.Point(327, 232)
Me.button_apply.Name = "button_apply"
Me.button_apply.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.button_apply.Size = New System.Drawing.Size(76, 24)
Me.button_apply.TabIndex = 2
Me.button_apply.Text = "Apply"
Me.button_apply.UseVisualStyleBackColor = False
'
'button_cancel
'
Me.button_cancel.BackColor = System.Drawing.SystemColors.Control
Me.button_cancel.Cursor = System.Windows.Forms.Cursors.Default
Me.button_cancel.ForeColor = System.Drawing.SystemColors.ControlText
Me.button_cancel.Location = New System.Drawing.Point(247, 232)
Me.button_cancel.Name = "button_cancel"
Me.button_cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.button_cancel.Size = New System.Drawing.Size(76, 24)
Me.button_cancel.TabIndex = 1
Me.button_cancel.Text = "Cancel"
Me.button_cancel.UseVisualStyleBackColor = False
'
'button_ok
'
Me.button_ok.BackColor = System.Drawing.SystemColors.Control
Me.button_ok.Cursor = System.Windows.Forms.Cursors.Default
Me.button_ok.ForeColor = System.Drawing.SystemColors.ControlText
Me.button_ok.Location = New System.Drawing.Point(167, 232)
Me.button_ok.Name = "button_ok"
Me.button_ok.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.button_ok.Size = New System.Drawing.Size(76, 24)
Me.button_ok.TabIndex = 0
Me.button_ok.Text = "OK"
Me.button_ok.UseVisualStyleBackColor = False
'
'tab_main
'
Me.tab_main.Controls.Add(Me._tab_main_TabPage1)
Me.tab_main.Controls.Add(Me._tab_main_TabPage2)
Me.tab_main.Controls.Add(Me._tab_main_TabPage4)
Me.tab_main.ItemSize = New System.Drawing.Size(42, 18)
Me.tab_main.Location = New System.Drawing.Point(8, 8)
Me.tab_main.Name = "tab_main"
Me.tab_main.SelectedIndex = 2
Me.tab_main.Size = New System.Drawing.Size(395, 218)
Me.tab_main.TabIndex = 1
'
'_tab_main_TabPage1
'
Me._tab_main_TabPage1.BackColor = System.Drawing.SystemColors.Control
Me._tab_main_TabPage1.Controls.Add(Me.Label_MultiCertDeletion)
Me._tab_main_TabPage1.Controls.Add(Me.ProgressBar2)
Me._tab_main_TabPage1.Controls.Add(Me.RemoveSelected)
Me._tab_main_TabPage1.Controls.Add(Me.listBox)
Me._tab_main_TabPage1.Controls.Add(Me.Label1)
Me._tab_main_TabPage1.Controls.Add(Me.Label2)
Me._tab_main_TabPage1.Controls.Add(Me._text_employeeNumber_0)
Me._tab_main_TabPage1.Controls.Add(Me.but_LaadiSert)
Me._tab_main_TabPage1.Location = New System.Drawing.Point(4, 22)
Me._tab_main_TabPage1.Name = "_tab_main_TabPage1"
Me._tab_main_TabPage1.Size = New System.Drawing.Size(387, 192)
Me._tab_main_TabPage1.TabIndex = 2
Me._tab_main_TabPage1.Text = "One person handling"
'
'Label_MultiCertDeletion
'
Me.Label_MultiCertDeletion.AutoSize = True
Me.Label_MultiCertDeletion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
Me.Label_MultiCertDeletion.ForeColor = System.Drawing.Color.Red
Me.Label_MultiCertDeletion.Location = New System.Drawing.Point(8, 45)
Me.Label_MultiCertDeletion.Name = "Label_MultiCertDeletion"
Me.Label_MultiCertDeletion.Size = New System.Drawing.Size(237, 13)
Me.Label_MultiCertDeletion.TabIndex = 48
Me.Label_MultiCertDeletion.Text = "Adding a new mapping will replace existing ones!"
Me.Label_MultiCertDeletion.Visible = False
'
'ProgressBar2
'
Me.ProgressBar2.Location = New System.Drawing.Point(274, 45)
Me.ProgressBar2.Name = "ProgressBar2"
Me.ProgressBar2.Size = New System.Drawing.Size(100, 13)
Me.ProgressBar2.TabIndex = 47
'
'RemoveSelected
'
Me.RemoveSelected.Location = New System.Drawing.Point(11, 142)
Me.RemoveSelected.Name = "RemoveSelected"
Me.RemoveSelected.Size = New System.Drawing.Size(85, 35)
Me.RemoveSelected.TabIndex = 46
Me.RemoveSelected.Text = "Remove selected"
Me.RemoveSelected.UseVisualStyleBackColor = True
'
'listBox
'
Me.listBox.FormattingEnabled = True
Me.listBox.HorizontalScrollbar = True
Me.listBox.Location = New System.Drawing.Point(104, 69)
Me.listBox.Name = "listBox"
Me.listBox.Size = New System.Drawing.Size(270, 108)
Me.listBox.TabIndex = 45
'
'Label1
'
Me.Label1.BackColor = System.Drawing.SystemColors.Control
Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label1.Location = New System.Drawing.Point(8, 20)
Me.Label1.Name = "Label1"
Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label1.Size = New System.Drawing.Size(89, 17)
Me.Label1.TabIndex = 43
Me.Label1.Text = "Personal Code:"
'
'Label2
'
Me.Label2.BackColor = System.Drawing.SystemColors.Control
Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
Me.Label2.Location = New System.Drawing.Point(9, 69)
Me.Label2.Name = "Label2"
Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.Label2.Size = New System.Drawing.Size(97, 70)
Me.Label2.TabIndex = 44
Me.Label2.Text = "Security Identity Mappings:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(duplicated entries " & _
    "are saved to AD as single)"
'
'_text_employeeNumber_0
'
Me._text_employeeNumber_0.AcceptsReturn = True
Me._text_employeeNumber_0.BackColor = System.Drawing.SystemColors.Window
Me._text_employeeNumber_0.Cursor = System.Windows.Forms.Cursors.IBeam
Me._text_employeeNumber_0.ForeColor = System.Drawing.SystemColors.WindowText
Me.text_employeeNumber.SetIndex(Me._text_employeeNumber_0, CType(0, Short))
Me._text_employeeNumber_0.Location = New System.Drawing.Point(104, 18)
Me._text_employeeNumber_0.MaxLength = 11
Me._text_employeeNumber_0.Name = "_text_employeeNumber_0"
Me._text_employeeNumber_0.RightToLeft = System.Windows.Forms.RightToLeft.No
Me._text_employeeNumber_0.Size = New System.Drawing.Size(164, 20)
Me._text_employeeNumber_0.TabIndex = 22
'
'but_LaadiSert
'
Me.but_LaadiSert.BackColor = System.Drawing.SystemColors.Control
Me.but_LaadiSert.Cursor = System.Windows.Forms.Cursors.Default
Me.but_LaadiSert.ForeColor = System.Drawing.SystemColors.ControlText
Me.but_LaadiSert.Location = New System.Drawing.Point(274, 16)
Me.but_LaadiSert.Name = "but_LaadiSert"
Me.but_LaadiSert.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.but_LaadiSert.Size = New System.Drawing.Size(100, 23)
Me.but_LaadiSert.TabIndex = 24
Me.but_LaadiSert.Text = "Get certificate"
Me.but_LaadiSert.UseVisualStyleBackColor = False
'
'_tab_main_TabPage2
'
Me._tab_main_TabPage2.BackColor = System.Drawing.SystemColors.Control
Me._tab_main_TabPage2.Controls.Add(Me.Label_Light_User_Warning)
Me._tab_main_TabPage2.Controls.Add(Me.Label_Allusers_Memo)
Me._tab_main_TabPage2.Controls.Add(Me.Label_Certificates_Added_Number)
Me._tab_main_TabPage2.Controls.Add(Me.Label_personal_codes_number)
Me._tab_main_TabPage2.Controls.Add(Me.Label_users_found_number)
Me._tab_main_TabPage2.Controls.Add(Me.Label_Certs_Added)
Me._tab_main_TabPage2.Controls.Add(Me.Label_Personal_Codes)
Me._tab_main_TabPage2.Controls.Add(Me.Label_Users_Found)
Me._tab_main_TabPage2.Controls.Add(Me.Button2_Bulk_Cert)
Me._tab_main_TabPage2.Controls.Add(Me.CheckBox1_Search_Subtree)
Me._tab_main_TabPage2.Controls.Add(Me.ProgressBar1)
Me._tab_main_TabPage2.Controls.Add(Me.AdTreeView1)
Me._tab_main_TabPage2.Controls.Add(Me.Button1)
Me._tab_main_TabPage2.Location = New System.Drawing.Point(4, 22)
Me._tab_main_TabPage2.Name = "_tab_main_TabPage2"
Me._tab_main_TabPage2.Size = New System.Drawing.Size(387, 192)
Me._tab_main_TabPage2.TabIndex = 3
Me._tab_main_TabPage2.Text = "All users"
'
'Label_Light_User_Warning
'
Me.Label_Light_User_Warning.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
Me.Label_Light_User_Warning.ForeColor = System.Drawing.Color.Red
Me.Label_Light_User_Warning.Location = New System.Drawing.Point(267, 5)
Me.Label_Light_User_Warning.Name = "Label_Light_User_Warning"
Me.Label_Light_User_Warning.Size = New System.Drawing.Size(118, 26)
Me.Label_Light_User_Warning.TabIndex = 3
Me.Label_Light_User_Warning.Text = "This procedure can" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "take long time to finish!"
Me.Label_Light_User_Warning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
Me.Label_Light_User_Warning.Visible = False
'
'Label_Allusers_Memo
'
Me.Label_Allusers_Memo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
Me.Label_Allusers_Memo.Location = New System.Drawing.Point(8, 10)
Me.Label_Allusers_Memo.Margin = New System.Windows.Forms.Padding(0)
Me.Label_Allusers_Memo.Name = "Label_Allusers_Memo"
Me.Label_Allusers_Memo.Size = New System.Drawing.Size(256, 175)
Me.Label_Allusers_Memo.TabIndex = 13
Me.Label_Allusers_Memo.Text = resources.GetString("Label_Allusers_Memo.Text")
'
'Label_Certificates_Added_Number
'
Me.Label_Certificates_Added_Number.Anchor = System.Windows.Forms.AnchorStyles.Right
Me.Label_Certificates_Added_Number.Location = New System.Drawing.Point(348, 158)
Me.Label_Certificates_Added_Number.Name = "Label_Certificates_Added_Number"
Me.Label_Certificates_Added_Number.Size = New System.Drawing.Size(34, 13)
Me.Label_Certificates_Added_Number.TabIndex = 11
Me.Label_Certificates_Added_Number.TextAlign = System.Drawing.ContentAlignment.MiddleRight
Me.Label_Certificates_Added_Number.Visible = False
'
'Label_personal_codes_number
'
Me.Label_personal_codes_number.Anchor = System.Windows.Forms.AnchorStyles.Right
Me.Label_personal_codes_number.Location = New System.Drawing.Point(348, 137)
Me.Label_personal_codes_number.Name = "Label_personal_codes_number"
Me.Label_personal_codes_number.Size = New System.Drawing.Size(34, 13)
Me.Label_personal_codes_number.TabIndex = 10
Me.Label_personal_codes_number.TextAlign = System.Drawing.ContentAlignment.MiddleRight
Me.Label_personal_codes_number.Visible = False
'
'Label_users_found_number
'
Me.Label_users_found_number.Anchor = System.Windows.Forms.AnchorStyles.Right
Me.Label_users_found_number.Location = New System.Drawing.Point(348, 116)
Me.Label_users_found_number.Name = "Label_users_found_number"
Me.Label_users_found_number.Size = New System.Drawing.Size(34, 13)
Me.Label_users_found_number.TabIndex = 9
Me.Label_users_found_number.TextAlign = System.Drawing.ContentAlignment.MiddleRight
Me.Label_users_found_number.Visible = False
'
'Label_Certs_Added
'
Me.Label_Certs_Added.AutoSize = True
Me.Label_Certs_Added.Location = New System.Drawing.Point(268, 158)
Me.Label_Certs_Added.Name = "Label_Certs_Added"
Me.Label_Certs_Added.Size = New System.Drawing.Size(67, 13)
Me.Label_Certs_Added.TabIndex = 8
Me.Label_Certs_Added.Text = "Certs added:"
Me.Label_Certs_Added.Visible = False
'
'Label_Personal_Codes
'
Me.Label_Personal_Codes.AutoSize = True
Me.Label_Personal_Codes.Location = New System.Drawing.Point(268, 137)
Me.Label_Personal_Codes.Name = "Label_Personal_Codes"
Me.Label_Personal_Codes.Size = New System.Drawing.Size(83, 13)
Me.Label_Personal_Codes.TabIndex = 7
Me.Label_Personal_Codes.Text = "Personal codes:"
Me.Label_Personal_Codes.Visible = False
'
'Label_Users_Found
'
Me.Label_Users_Found.AutoSize = True
Me.Label_Users_Found.Location = New System.Drawing.Point(268, 116)
Me.Label_Users_Found.Name = "Label_Users_Found"
Me.Label_Users_Found.Size = New System.Drawing.Size(67, 13)
Me.Label_Users_Found.TabIndex = 6
Me.Label_Users_Found.Text = "Users found:"
Me.Label_Users_Found.Visible = False
'
'Button2_Bulk_Cert
'
Me.Button2_Bulk_Cert.Enabled = False
Me.Button2_Bulk_Cert.Location = New System.Drawing.Point(271, 55)
Me.Button2_Bulk_Cert.Name = "Button2_Bulk_Cert"
Me.Button2_Bulk_Cert.Size = New System.Drawing.Size(110, 23)
Me.Button2_Bulk_Cert.TabIndex = 5
Me.Button2_Bulk_Cert.Text = "Get all certificates"
Me.Button2_Bulk_Cert.UseVisualStyleBackColor = True
'
'CheckBox1_Search_Subtree
'
Me.CheckBox1_Search_Subtree.AutoSize = True
Me.CheckBox1_Search_Subtree.Checked = True
Me.CheckBox1_Search_Subtree.CheckState = System.Windows.Forms.CheckState.Checked
Me.CheckBox1_Search_Subtree.Location = New System.Drawing.Point(273, 84)
Me.CheckBox1_Search_Subtree.Name = "CheckBox1_Search_Subtree"
Me.CheckBox1_Search_Subtree.Size = New System.Drawing.Size(111, 17)
Me.CheckBox1_Search_Subtree.TabIndex = 4
Me.CheckBox1_Search_Subtree.Text = "include subfolders"
Me.CheckBox1_Search_Subtree.UseVisualStyleBackColor = True
'
'ProgressBar1
'
Me.ProgressBar1.Location = New System.Drawing.Point(271, 35)
Me.ProgressBar1.Name = "ProgressBar1"
Me.ProgressBar1.Size = New System.Drawing.Size(110, 13)
Me.ProgressBar1.TabIndex = 3
'
'AdTreeView1
'
Me.AdTreeView1.AuthPassword = Nothing
Me.AdTreeView1.AuthUsername = Nothing
Me.AdTreeView1.ExpandGroups = False
Me.AdTreeView1.HideSelection = False
Me.AdTreeView1.ImageIndex = 0
Me.AdTreeView1.ImageList = Me.ImageList1
Me.AdTreeView1.LoadOnDemand = False
Me.AdTreeView1.Location = New System.Drawing.Point(3, 6)
Me.AdTreeView1.Name = "AdTreeView1"
Me.AdTreeView1.SelectedImageIndex = 0
Me.AdTreeView1.SelectedNode = Nothing
Me.AdTreeView1.Size = New System.Drawing.Size(262, 180)
Me.AdTreeView1.TabIndex = 2
'
'ImageList1
'
Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
Me.ImageList1.Images.SetKeyName(0, "ComputerImage")
Me.ImageList1.Images.SetKeyName(1, "ContainerImage")
Me.ImageList1.Images.SetKeyName(2, "GroupImage")
Me.ImageList1.Images.SetKeyName(3, "OrgImage")
Me.ImageList1.Images.SetKeyName(4, "RootImage")
Me.ImageList1.Images.SetKeyName(5, "UserImage")
'
'Button1
'
Me.Button1.Location = New System.Drawing.Point(271, 6)
Me.Button1.Name = "Button1"
Me.Button1.Size = New System.Drawing.Size(110, 23)
Me.Button1.TabIndex = 0
Me.Button1.Text = "Reload AD"
Me.Button1.UseVisualStyleBackColor = True
'
'_tab_main_TabPage4
'
Me._tab_main_TabPage4.BackColor = System.Drawing.SystemColors.Control
Me._tab_main_TabPage4.Controls.Add(Me.text_lastLogonTimestamp)
Me._tab_main_TabPage4.Controls.Add(Me.text_ldapPath)
Me._tab_main_TabPage4.Controls.Add(Me.text_passwordLastChanged)
Me._tab_main_TabPage4.Controls.Add(Me.label_lastLogonTimestamp)
Me._tab_main_TabPage4.Controls.Add(Me.label_ldapPath)
Me._tab_main_TabPage4.Controls.Add(Me.label_passwordLastChanged)
Me._tab_main_TabPage4.Location = New System.Drawing.Point(4, 22)
Me._tab_main_TabPage4.Name = "_tab_main_TabPage4"
Me._tab_main_TabPage4.Size = New System.Drawing.Size(387, 192)
Me._tab_main_TabPage4.TabIndex = 1
Me._tab_main_TabPage4.Text = "Other"
'
'text_lastLogonTimestamp
'
Me.text_lastLogonTimestamp.AcceptsReturn = True
Me.text_lastLogonTimestamp.BackColor = System.Drawing.SystemColors.Control
Me.text_lastLogonTimestamp.Cursor = System.Windows.Forms.Cursors.IBeam
Me.text_lastLogonTimestamp.ForeColor = System.Drawing.SystemColors.WindowText
Me.text_lastLogonTimestamp.Location = New System.Drawing.Point(110, 34)
Me.text_lastLogonTimestamp.MaxLength = 0
Me.text_lastLogonTimestamp.Name = "text_lastLogonTimestamp"
Me.text_lastLogonTimestamp.ReadOnly = True
Me.text_lastLogonTimestamp.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.text_lastLogonTimestamp.Size = New System.Drawing.Size(265, 20)
Me.text_lastLogonTimestamp.TabIndex = 21
'
'text_ldapPath
'
Me.text_ldapPath.AcceptsReturn = True
Me.text_ldapPath.BackColor = System.Drawing.SystemColors.Control
Me.text_ldapPath.Cursor = System.Windows.Forms.Cursors.IBeam
Me.text_ldapPath.ForeColor = System.Drawing.SystemColors.WindowText
Me.text_ldapPath.Location = New System.Drawing.Point(110, 10)
Me.text_ldapPath.MaxLength = 0
Me.text_ldapPath.Name = "text_ldapPath"
Me.text_ldapPath.ReadOnly = True
Me.text_ldapPath.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.text_ldapPath.Size = New System.Drawing.Size(265, 20)
Me.text_ldapPath.TabIndex = 19
'
'text_passwordLastChanged
'
Me.text_passwordLastChanged.AcceptsReturn = True
Me.text_passwordLastChanged.BackColor = System.Drawing.SystemColors.Control
Me.text_passwordLastChanged.Cursor = System.Windows.Forms.Cursors.IBeam
Me.text_passwordLastChanged.ForeColor = System.Drawing.SystemColors.WindowText
Me.text_passwordLastChanged.Location = New System.Drawing.Point(110, 58)
Me.text_passwordLastChanged.MaxLength = 0
Me.text_passwordLastChanged.Name = "text_passwordLastChanged"
Me.text_passwordLastChanged.ReadOnly = True
Me.text_passwordLastChanged.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.text_passwordLastChanged.Size = New System.Drawing.Size(265, 20)
Me.text_passwordLastChanged.TabIndex = 18
'
'label_lastLogonTimestamp
'
Me.label_lastLogonTimestamp.BackColor = System.Drawing.SystemColors.Control
Me.label_lastLogonTimestamp.Cursor = System.Windows.Forms.Cursors.Default
Me.label_lastLogonTimestamp.ForeColor = System.Drawing.SystemColors.ControlText
Me.label_lastLogonTimestamp.Location = New System.Drawing.Point(6, 38)
Me.label_lastLogonTimestamp.Name = "label_lastLogonTimestamp"
Me.label_lastLogonTimestamp.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.label_lastLogonTimestamp.Size = New System.Drawing.Size(113, 17)
Me.label_lastLogonTimestamp.TabIndex = 42
Me.label_lastLogonTimestamp.Text = "Last Logon:"
'
'label_ldapPath
'
Me.label_ldapPath.BackColor = System.Drawing.SystemColors.Control
Me.label_ldapPath.Cursor = System.Windows.Forms.Cursors.Default
Me.label_ldapPath.ForeColor = System.Drawing.SystemColors.ControlText
Me.label_ldapPath.Location = New System.Drawing.Point(6, 15)
Me.label_ldapPath.Name = "label_ldapPath"
Me.label_ldapPath.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.label_ldapPath.Size = New System.Drawing.Size(113, 17)
Me.label_ldapPath.TabIndex = 40
Me.label_ldapPath.Text = "LDAP Path:"
'
'label_passwordLastChanged
'
Me.label_passwordLastChanged.BackColor = System.Drawing.SystemColors.Control
Me.label_passwordLastChanged.Cursor = System.Windows.Forms.Cursors.Default
Me.label_passwordLastChanged.ForeColor = System.Drawing.SystemColors.ControlText
Me.label_passwordLastChanged.Location = New System.Drawing.Point(6, 62)
Me.label_passwordLastChanged.Name = "label_passwordLastChanged"
Me.label_passwordLastChanged.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.label_passwordLastChanged.Size = New System.Drawing.Size(113, 17)
Me.label_passwordLastChanged.TabIndex = 39
Me.label_passwordLastChanged.Text = "Password Changed:"
'
'Standard_Form
'
Me.AcceptButton = Me.button_ok
Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.SystemColors.Control
Me.ClientSize = New System.Drawing.Size(409, 264)
Me.Controls.Add(Me.button_apply)
Me.Controls.Add(Me.button_cancel)
Me.Controls.Add(Me.button_ok)
Me.Controls.Add(Me.tab_main)
Me.Cursor = System.Windows.Forms.Cursors.Default
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
Me.Location = New System.Drawing.Point(3, 25)
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.Name = "Standard_Form"
Me.RightToLeft = System.Windows.Forms.RightToLeft.No
Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
Me.tab_main.ResumeLayout(False)
Me._tab_main_TabPage1.ResumeLayout(False)
Me._tab_main_TabPage1.PerformLayout()
Me._tab_main_TabPage2.ResumeLayout(False)
Me._tab_main_TabPage2.PerformLayout()
Me._tab_main_TabPage4.ResumeLayout(False)
Me._tab_main_TabPage4.PerformLayout()
CType(Me.text_altSecurityIdentities, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.text_employeeNumber, System.ComponentModel.ISupportInitialize).EndInit()
CType(Me.text_extensionAttribute, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)

End Sub
   Friend WithEvents listBox As System.Windows.Forms.ListBox
   Friend WithEvents RemoveSelected As System.Windows.Forms.Button
   Friend WithEvents Button1 As System.Windows.Forms.Button
   Friend WithEvents AdTreeView1 As Cjwdev.ActiveDirectory.AdTreeView
   Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
   Friend WithEvents CheckBox1_Search_Subtree As System.Windows.Forms.CheckBox
   Friend WithEvents Button2_Bulk_Cert As System.Windows.Forms.Button
   Public WithEvents _tab_main_TabPage2 As System.Windows.Forms.TabPage
   Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
   Friend WithEvents Label_Certs_Added As System.Windows.Forms.Label
   Friend WithEvents Label_Personal_Codes As System.Windows.Forms.Label
   Friend WithEvents Label_Users_Found As System.Windows.Forms.Label
   Friend WithEvents Label_users_found_number As System.Windows.Forms.Label
   Friend WithEvents Label_Certificates_Added_Number As System.Windows.Forms.Label
   Friend WithEvents Label_personal_codes_number As System.Windows.Forms.Label
   Public WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
   Private WithEvents tab_main As System.Windows.Forms.TabControl
   Friend WithEvents Label_MultiCertDeletion As System.Windows.Forms.Label
   Friend WithEvents Label_Allusers_Memo As System.Windows.Forms.Label
   Friend WithEvents Label_Light_User_Warning As System.Windows.Forms.Label
#End Region 
End Class
