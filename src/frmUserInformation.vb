' Declares the fields of a Windows Forms window: list views with column headers, labels, a group
' box, and right-click menus with select-all and copy items. It also holds threading settings,
' read flags, data lists and per-list sort state, all starting at fixed defaults. The constructor
' builds the controls, and Dispose releases the designer's component container before the base
' form is disposed.
Imports System.DirectoryServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmUserInformation
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The three column headers belong to this list view's columns.
    ''' </summary>
    Friend WithEvents LVUserMailAttributes As ListView
    Friend WithEvents ColUserMailAttribute As ColumnHeader
    Friend WithEvents ColUserMailInventoryValue As ColumnHeader
    Friend WithEvents ColUserMailADValue As ColumnHeader
    Friend WithEvents lblName As Label
    Friend WithEvents grpbGroupAttributes As GroupBox
    Friend WithEvents lblSAMAccountName As Label
    Friend WithEvents lblUserPrincipalName As Label
    Friend WithEvents lblMail As Label
    Friend WithEvents lblMailData As Label
    Friend WithEvents lblSAMAccountNameData As Label
    Friend WithEvents lblUserPrincipalNameData As Label
    Friend WithEvents lblNameData As Label
    Friend WithEvents lblDescriptionData As Label
    ''' <summary>
    ''' Each context menu is declared next to its own select-all and copy menu items.
    ''' </summary>
    Friend WithEvents cmsLVUserAttributes As ContextMenuStrip
    Friend WithEvents tsmiSelectAllLVUserAttributes As ToolStripMenuItem
    Friend WithEvents tsmiCopyLVUserAttributes As ToolStripMenuItem
    Friend WithEvents cmsLVUserGroups As ContextMenuStrip
    Friend WithEvents tsmiSelectAllLVUserGroups As ToolStripMenuItem
    Friend WithEvents tsmiCopyLVUserGroups As ToolStripMenuItem
    Friend WithEvents cmsLVUserMailAttributes As ContextMenuStrip
    Friend WithEvents tsmiSelectAllLVUserMailAttributes As ToolStripMenuItem
    Friend WithEvents tsmiCopyLVUserMailAttributes As ToolStripMenuItem

    ''' <summary>
    ''' Public so other code can read or change them; threading is on by default and the default
    ''' thread count is 300.
    ''' </summary>
    Public boolUseThreading As Boolean = True
    Public thrExecutionThread As Threading.Thread
    Public lstThreads As New List(Of Threading.Thread)
    Public intDefaultNumberOfThreads As Integer = 300

    Public boolMainThreadInExecution As Boolean = False
    Public thrMainThread As Threading.Thread

    ''' <summary>
    ''' All four flags start False, and their names are kept as spelled.
    ''' </summary>
    Private boolGroupInformtionFromInventoryRead As Boolean = False
    Private boolDomainInformtionFromADRead As Boolean = False
    Private boolGroupsInformationFromADRead As Boolean = False
    Private boolUserInformationFromADRead As Boolean = False

    ''' <summary>
    ''' Each inner List(Of String) holds one row of strings, so these are lists of rows.
    ''' </summary>
    Private lstInventoryInfo As New List(Of List(Of String))
    Private lstNameOfUsers As New List(Of List(Of String))
    Private lstObjectGUIDOfGroups As New List(Of List(Of String))
    Private strPresentInventoryDomainName As String = ""
    Private lngPresentInventoryDomainLockoutDurationInSeconds As Long = 0
    Private lngPresentInventoryDomainmaxPwdAge As Long = 0

    ''' <summary>
    ''' These start as Nothing and stay so until something assigns them.
    ''' </summary>
    Private srGroupSearchResult As SearchResult = Nothing
    Private srGroupSearchResultCollection As SearchResultCollection = Nothing
    Private deGroupSearchResultDirectoryEntry As DirectoryEntry = Nothing
    Private strUserObjectGUID As String

    Private lstOfClassUserAttributes As New List(Of ClassUserAttribute)
    Private lstOfClassUserMailAttributes As New List(Of ClassUserAttribute)
    Private lstOfClassGroupsThatUserBelongs As New List(Of ClassGroupsThatUserBelongs)
    Private lstOfClassDomainControllersAttributes As New List(Of PublicVariables.ClassDomainControllersAttributes)

    ''' <summary>
    ''' Each list view keeps a current and a last sort column, and all of them start at column 0.
    ''' </summary>
    Private lvUserAttributesSortColumn As Integer = 0
    Private lvUserAttributesLastSortColumn As Integer = 0
    Private lvUserGroupsSortColumn As Integer = 0
    Private lvUserGroupsLastSortColumn As Integer = 0
    Private LVUserMailAttributesSortColumn As Integer = 0
    Private LVUserMailAttributesLastSortColumn As Integer = 0

    Private lstDomainGroupsAttributes As New List(Of PublicVariables.ClassGroupAttributes)

    Private lstAttributeCharacteristics As New List(Of ClassAttributeCharacteristics)

    ''' <summary>
    ''' InitializeComponent must run first, since every WithEvents control field is Nothing until it
    ''' creates it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            ' Components are released only on an explicit dispose, and the container may be
            ' Nothing when the designer added none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
