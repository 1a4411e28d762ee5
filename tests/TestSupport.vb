Imports System.IO
Imports Microsoft.Data.Sqlite

' The program keeps its state in module globals, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestSupport
    ''' <summary>
    ''' Starts the program's data as a first start does: a new folder, a new encrypted database.
    ''' </summary>
    Public Function StartWithNewDatabase() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "adsaa-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        OpenApplicationData(strFolder)
        Return strFolder
    End Function

    Private strInventoriedFolder As String

    ''' <summary>
    ''' One inventory of the stand-in DC (stubs/ad-dc), made once with the logon its settings name
    ''' and shared by the tests that read an inventory; each call reopens that database.
    ''' </summary>
    Public Function StartWithInventory() As String
        If strInventoriedFolder Is Nothing Then
            strInventoriedFolder = StartWithNewDatabase()
            LogIn("Secret1!", "Secret1!")
            SetDCLogon(Environment.GetEnvironmentVariable("AD_DC_PASSWORD"))
            Assert.True(ExecuteInventory(True), strExecutionStatus & vbLf & ErrorLogText())
        Else
            ' As a new start of the program: the last start's connection ends first.
            sqlDBConnection.Close()
            OpenApplicationData(strInventoriedFolder)
            LogIn("Secret1!")
            SetDCLogon(Environment.GetEnvironmentVariable("AD_DC_PASSWORD"))
        End If
        lngIDInventory = GetIDInventory()
        Return strInventoriedFolder
    End Function

    ''' <summary>
    ''' Opens a screen on the open database with its button in the main window, the main window's
    ''' inventory lists filled as its Load fills them.
    ''' </summary>
    Public Function OpenScreen(Of T As Form)(ByVal fnButton As Func(Of FrmMain, Button)) As T
        Dim frmMainWindow As FrmMain = MainWindow()
        frmMainWindow.Show()
        ShowInventoryList()
        SelectLastInventory()
        fnButton(frmMainWindow).PerformClick()
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>
    ''' Logs in through the login window as a user does: the first time with a new password and its
    ''' confirmation, later with the password. Returns the captions of the message boxes it answered.
    ''' </summary>
    Public Function LogIn(ByVal strPassword As String, Optional ByVal strConfirmation As String = Nothing) As List(Of String)
        Return UseLoginWindow(Sub(frmLogin)
                                  If frmLogin.CmdBtnSavePassword.Visible Then
                                      frmLogin.TxtbNewPassword.Text = strPassword
                                      frmLogin.TxtbConfirmPassword.Text = strConfirmation
                                      frmLogin.CmdBtnSavePassword.PerformClick()
                                  Else
                                      frmLogin.TxtbPassword.Text = strPassword
                                      frmLogin.CmdBtnEnter.PerformClick()
                                  End If
                              End Sub)
    End Function

    ''' <summary>
    ''' Opens the login window, does what the user does in it, and answers its message boxes.
    ''' </summary>
    Public Function UseLoginWindow(ByVal actUser As Action(Of FrmUserAuthentication)) As List(Of String)
        Dim lstCaptions As New List(Of String)
        Using tmrAnswer As New Timer With {.Interval = 100}
            AddHandler tmrAnswer.Tick, Sub() AnswerMessageBoxes(lstCaptions)
            tmrAnswer.Start()
            Using frmLogin As New FrmUserAuthentication
                frmLogin.Show()
                actUser(frmLogin)
                Application.DoEvents()
            End Using
        End Using
        Return lstCaptions
    End Function

    ''' <summary>The nodes attached to the tree, parents before children.</summary>
    Public Function TreeNodes(ByVal tnNodes As TreeNodeCollection) As List(Of TreeNode)
        Dim lstNodes As New List(Of TreeNode)
        For Each tnNode As TreeNode In tnNodes
            lstNodes.Add(tnNode)
            lstNodes.AddRange(TreeNodes(tnNode.Nodes))
        Next
        Return lstNodes
    End Function

    Public Sub SetDCLogon(ByVal strPassword As String)
        strDomainToInventory = Environment.GetEnvironmentVariable("AD_DC_DOMAIN")
        strUserLDAPToInventory = Environment.GetEnvironmentVariable("AD_DC_USER")
        strPasswdUserLDAPToInventory = strPassword
    End Sub

    ''' <summary>The program's main window, the default instance its modules use.</summary>
    Public Function MainWindow() As FrmMain
        Return ADSecurityAssessmentAndAudit.My.MyProject.Forms.FrmMain
    End Function

    ''' <summary>Closes the open message boxes, keeping their captions.</summary>
    Public Sub AnswerMessageBoxes(ByVal lstCaptions As List(Of String))
        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList()
            If frmOpen.GetType().Name.Contains("MessageBox") Then
                lstCaptions.Add(frmOpen.Text)
                frmOpen.Close()
            End If
        Next
    End Sub

    ''' <summary>The errors the program logged, to explain a failure.</summary>
    Public Function ErrorLogText() As String
        Dim strErrors As String = ""
        Dim sqlReader = New SqliteCommand("SELECT MethodName, ErrorDescription FROM ErrorLog;", sqlDBConnection).ExecuteReader()
        Do While sqlReader.Read()
            strErrors &= sqlReader.GetString(0) & ": " & sqlReader.GetString(1) & vbLf
        Loop
        Return strErrors
    End Function

    Public Function QueryScalar(ByVal strSQL As String) As Object
        Return New SqliteCommand(strSQL, sqlDBConnection).ExecuteScalar()
    End Function
End Module
