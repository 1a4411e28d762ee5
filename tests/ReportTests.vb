Imports System.IO
Imports System.Reflection
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Public Class ReportTests

    ''' <summary>
    ''' Makes the report with FrmMain's report button, from the inventory selected in the main
    ''' window's combos, and checks that it logged no error; returns the file it wrote, or Nothing.
    ''' </summary>
    Private Function RunReport() As String
        Dim frmMainWindow As FrmMain = MainWindow()
        frmMainWindow.Show()
        ShowInventoryList()
        SelectLastInventory()
        Dim lstBefore As String() = Directory.GetFiles(strReportPath)
        Dim lngErrorsBefore As Long = ErrorsOtherThanOpeningTheFile()
        frmMainWindow.BtnCreateReport.PerformClick()
        Assert.True(lngErrorsBefore = ErrorsOtherThanOpeningTheFile(), ErrorLogText())
        Return Directory.GetFiles(strReportPath).Except(lstBefore).SingleOrDefault()
    End Function

    ''' <summary>Every cell's text of the report, keyed by sheet and cell, e.g. "Users!B5".</summary>
    Private Function ReportCells(ByVal strFile As String) As Dictionary(Of String, String)
        Dim dicCells As New Dictionary(Of String, String)
        Using xlsxFile As SpreadsheetDocument = SpreadsheetDocument.Open(strFile, False)
            Dim lstStrings = xlsxFile.WorkbookPart.SharedStringTablePart.SharedStringTable.Elements(Of SharedStringItem)().ToList()
            For Each shtSheet As Sheet In xlsxFile.WorkbookPart.Workbook.Descendants(Of Sheet)()
                Dim wksPart = CType(xlsxFile.WorkbookPart.GetPartById(shtSheet.Id), WorksheetPart)
                For Each celCell As Cell In wksPart.Worksheet.Descendants(Of Cell)()
                    Dim strValue As String = celCell.CellValue?.Text
                    If celCell.DataType IsNot Nothing AndAlso celCell.DataType.Value = CellValues.SharedString Then strValue = lstStrings(CInt(strValue)).InnerText
                    dicCells(shtSheet.Name.Value & "!" & celCell.CellReference.Value) = strValue
                Next
            Next
        End Using
        Return dicCells
    End Function

    Private Function SheetNames(ByVal strFile As String) As List(Of String)
        Using xlsxFile As SpreadsheetDocument = SpreadsheetDocument.Open(strFile, False)
            Return xlsxFile.WorkbookPart.Workbook.Descendants(Of Sheet)().Select(Function(s) s.Name.Value).ToList()
        End Using
    End Function

    ''' <summary>The detail sheet whose title (in C2) is the one given.</summary>
    Private Function DetailSheet(ByVal dicCells As Dictionary(Of String, String), ByVal strTitle As String) As String
        Return dicCells.First(Function(c) c.Key.EndsWith("!C2") AndAlso c.Value.Trim = strTitle).Key.Split("!"c)(0)
    End Function

    ''' <summary>The row numbers of a sheet's column whose cell holds the value.</summary>
    Private Function RowsWith(ByVal dicCells As Dictionary(Of String, String), ByVal strSheet As String, ByVal strColumn As String, ByVal strValue As String) As List(Of String)
        Return dicCells.Where(Function(c) c.Key.StartsWith(strSheet & "!" & strColumn) AndAlso c.Value = strValue).Select(Function(c) c.Key.Substring(strSheet.Length + 2)).ToList()
    End Function

    Private Function ErrorsOtherThanOpeningTheFile() As Long
        ' InformationExport ends by opening the file in its viewer, which this machine has not.
        Return QueryScalar("SELECT COUNT(*) FROM ErrorLog WHERE StackTrace NOT LIKE '%Process.Start%';")
    End Function

    <Fact>
    Public Sub ReportOfTheInventoryHoldsItsSheetsAndCounts()
        StartWithInventory()

        Dim strFile As String = RunReport()

        Assert.True(strFile IsNot Nothing, ErrorLogText())
        Assert.Matches("^Report\.-\.\d{8}\.-\.\d{6}\.xlsx$", Path.GetFileName(strFile))
        Dim lstSheets As List(Of String) = SheetNames(strFile)
        Assert.Equal({"Executive Summary", "Forest", "Users", "Groups", "Computers", "Organizational Units", "Exchange Devices"}, lstSheets.Take(7))
        For Each strDetail As String In {"U(1)", "G(1)", "C(1)", "O(1)", "E(1)"}
            Assert.Contains(strDetail, lstSheets)
        Next

        Dim dicCells As Dictionary(Of String, String) = ReportCells(strFile)
        Assert.Equal("Users", dicCells("Executive Summary!A5"))
        Assert.Equal(QueryScalar("SELECT COUNT(*) FROM ADObject O INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) WHERE SC.SchemaClassName = 'user';").ToString, dicCells("Executive Summary!B5"))
        ' The disabled user's row in the list of all user accounts.
        Dim strRow As String = RowsWith(dicCells, "U(1)", "D", "Carol White").First()
        Assert.Equal("[D]", dicCells("U(1)!B" & strRow))
        ' Each logon-hours finding takes its own risk level.
        For Each strTest As String In {"NotDefined", "Restricted"}
            Dim strTitle As String = If(strTest = "NotDefined", "LogOn Hours - Not Defined", "LogOn Hours - Restricted")
            Assert.Equal(QueryScalar("SELECT TestRiskLevel_Enabled FROM ClassAttributeRiskLevel WHERE TestName = '" & strTest & "';").ToString, dicCells("Users!B" & RowsWith(dicCells, "Users", "A", strTitle).First()))
        Next
        ' The disabled accounts' row of a finding takes the disabled description.
        Assert.Equal(QueryScalar("SELECT TestRiskDescription_Disable FROM ClassAttributeRiskLevel WHERE TestName = 'BadPwdTmLessEq1Day';").ToString, dicCells("Users!D" & RowsWith(dicCells, "Users", "A", "Failed LogOn Attempts - <= 1 day").Last()))
        ' An account that expires in three days counts in its range, not as never expiring.
        Assert.Equal("1", dicCells("Users!C" & RowsWith(dicCells, "Users", "A", "Account Expires In - > 1 day And <= 7 days").Single()))
        ' With no trusts, the domain controller still stands under its own headers.
        Assert.Equal("dc1.corp.example.test", dicCells("Forest!B" & (CInt(RowsWith(dicCells, "Forest", "A", " - Domain Controllers").Single()) + 1)))

        ' The locked account counts and is listed as locked, not as unlocked.
        Assert.Equal("1", dicCells("Users!C" & RowsWith(dicCells, "Users", "A", "Locked Accounts").Single()))
        Assert.Single(RowsWith(dicCells, DetailSheet(dicCells, "Locked Accounts"), "B", "grace.hall"))
        Assert.Empty(RowsWith(dicCells, DetailSheet(dicCells, "UnLocked Accounts"), "B", "grace.hall"))
        ' Computers that logged on: an old OS in the lifecycle sheet, one with none in its own.
        Dim strSheet As String = DetailSheet(dicCells, "Computer Operating System Lifecycle (active in the last 90 days)")
        Assert.Equal("Windows Server 2012 R2 Standard", dicCells(strSheet & "!B" & RowsWith(dicCells, strSheet, "H", "SRV-WEB01").Single()))
        Assert.Single(RowsWith(dicCells, DetailSheet(dicCells, "Computers With Unknown Operating System (active in the last 90 days)"), "B", "NAS-002"))
    End Sub

    <Fact>
    Public Sub TwoReportsInOneSessionHoldTheSameCells()
        StartWithInventory()

        Dim strFirst As String = RunReport()
        ' The file name counts seconds.
        Threading.Thread.Sleep(1100)
        Dim strSecond As String = RunReport()

        Assert.True(strFirst IsNot Nothing AndAlso strSecond IsNot Nothing, ErrorLogText())
        Assert.Equal(ReportCells(strFirst), ReportCells(strSecond))
    End Sub

    <Fact>
    Public Sub EmptyDatabaseWritesNoReport()
        StartWithNewDatabase()
        LogIn("Secret1!", "Secret1!")
        lngIDInventory = GetIDInventory()
        Dim lstMessages As New List(Of String)

        Using tmrAnswer As New Timer With {.Interval = 100}
            ' Mono's message box keeps its text in this field.
            AddHandler tmrAnswer.Tick, Sub()
                                           For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToList()
                                               lstMessages.Add(frmOpen.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frmOpen))
                                               frmOpen.Close()
                                           Next
                                       End Sub
            tmrAnswer.Start()
            InformationExport()
        End Using

        Assert.Equal({"Can't create the report." & vbCr & vbCr & "The Active Directory inventory is empty!"}, lstMessages)
        Assert.Empty(Directory.GetFiles(strReportPath))
    End Sub

End Class
