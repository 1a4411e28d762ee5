Imports System.Runtime.InteropServices
Imports ADSecurityAssessmentAndAudit.PublicVariables

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmUsersTestResults
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, so managed components
            ' must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base form releases its handle even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

#Disable Warning IDE1006 ' Naming Styles
    ''' <summary> 
    ''' Function to move to LVResultDetaisl selected column when:
    ''' a) LVResultDetails column clicked
    ''' </summary>
    ''' <remarks>Properties/variables declaration</remarks>
    Dim LvResultDetailsSortColumn As Int32 = 0

    ''' <summary>
    ''' Variables to ensure when a item in LVResultDetails is clicked and that column is selected, the
    ''' results should be not ordered again, this is the previous selected value.
    ''' </summary>
    Dim LvResultDetailsLastSortColumn As Int32 = 0

    Dim lstClUserAttributes As List(Of ClassUserAttributes)

    Dim lstADObjectPropertiesValuesMatrix As New List(Of List(Of String))
    Dim lstPCTVTestResultNodes As New List(Of PCTVTestResultNodes)

    Dim ClAllFailedLogOnInformation As ClassAllFailedLogOnInformation

    ''' <summary>
    ''' These column indexes start at 0 and point at the first column until they are set.
    ''' </summary>
    Dim intPropObjectGUIDIndex As Integer = 0
    Dim intPropdistinguishedNameIndex As Integer = 0
    Dim intPropDescriptionIndex As Integer = 0
    Dim intPropSamAccountNameIndex As Integer = 0

    Dim intUserTestResultColumnIndex As Integer = 0

#Enable Warning IDE1006 ' Naming Styles

    Dim DblLVCol0Width As Double = 0.0, DblLVCol1Width As Double = 0.0, DblLVCol2Width As Double = 0.0, DblLVCol3Width As Double = 0.0,
        DblLVCol4Width As Double = 0.0, DblLVCol5Width As Double = 0.0, DblLVCol6Width As Double = 0.0, DblLVCol7Width As Double = 0.0,
        DblLVCol8Width As Double = 0.0, DblLVCol9Width As Double = 0.0, DblLVCol10Width As Double = 0.0

    Dim imglstLVImageList As New ImageList

    ''' <summary>
    ''' List of TreeView nodes that match text to find in TV nodes.
    ''' </summary>
    Dim LstNodesThatMatch As New List(Of TreeNode)

    ''' <summary>
    ''' Text that is being searched.
    ''' </summary>
    Dim strCurrentTextToSearch As String = ""

    ''' <summary>
    ''' Previous text being searched.
    ''' </summary>
    Dim strPreviousTextToSearch As String = ""

    ''' <summary>
    ''' Index of the found tree node.
    ''' </summary>
    Dim intFoundTreeNodeIndex As Integer = 0

    ''' <summary>
    ''' The string is marshalled as a wide-character pointer because the edit-control message this
    ''' is used with expects a Unicode string in lParam, whatever the CharSet.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=System.Runtime.InteropServices.CharSet.Auto)>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Int32, ByVal wParam As Int32,
                                        <MarshalAs(UnmanagedType.LPWStr)> ByVal lParam As String) As Int32
    End Function
    ''' <summary>
    ''' EM_SETCUEBANNER sets the grey hint text a TextBox shows while empty; a nonzero wParam keeps
    ''' the hint visible while the box has focus.
    ''' </summary>
    Private Const EM_SETCUEBANNER As Int32 = &H1501

    ''' <summary>
    ''' Declaring New replaces the designer's default constructor, so InitializeComponent must be
    ''' called here before any control is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
