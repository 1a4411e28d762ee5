''' <summary>
''' Refreshes parts of FrmMain and turns stored codes into readable text. The inventory routines
''' read records through SelectRecords. ShowInventoryList fills the forest combo and selects its
''' first entry, then passes the records to UpdateInventoryDatesComboBox, which fills the date combo
''' for that forest. SelectLastInventory points both combos at the inventory whose ID
''' SelectRecords.GetIDInventory returns. The two number formatters share the
''' nfiNumberFormatInfoToAply field, and UpdateConnectionStatus writes the module-level connection
''' flags. Exceptions raised inside each Try block are logged through InsertRecords.InsertErrorLog
''' with the method name, and the caller gets the default result instead.
''' </summary>
Public Module SharedFunctionsAndProcedures
    Public Sub ShowInventoryList()
        Dim strInventoryForest As String
        Dim lstInventoryInfo As List(Of List(Of String))
        Dim lstInventoryForests As List(Of String)

        Try
            ' Each inventory entry is a list of strings. Elsewhere in this module, Item(0) is
            ' matched against the inventory ID, Item(1) fills the date combo and Item(2) is
            ' compared with the forest name.
            lstInventoryInfo = SelectRecords.GetInventoryInfo()
            lstInventoryForests = SelectRecords.GetInventoryForests()
            ' The forest combo is emptied before it is refilled, so calling this routine again
            ' never duplicates forest names.
            If FrmMain.CbInventoryForests.Items.Count > 0 Then
                FrmMain.CbInventoryForests.Items.Clear()
            End If
            If lstInventoryForests.Count > 0 Then
                For Each strInventoryForest In lstInventoryForests
                    FrmMain.CbInventoryForests.Items.Add(strInventoryForest)
                Next
                ' The first forest must be selected before UpdateInventoryDatesComboBox runs,
                ' because that routine filters by CbInventoryForests.SelectedItem. If nothing were
                ' selected, its ToString call would throw, and the exception would be logged.
                FrmMain.CbInventoryForests.SelectedIndex = 0
                UpdateInventoryDatesComboBox(lstInventoryInfo)
                ' The title becomes the form's Tag followed by "(forest - date)", taken from the
                ' two current selections.
                FrmMain.Text = FrmMain.Tag + " (" + FrmMain.CbInventoryForests.SelectedItem + " - " + FrmMain.CBInventoryDatesByForest.SelectedItem + ")"
            Else
                ' With no forests returned, the combos are left empty and the title tells the user
                ' that no inventory exists yet.
                FrmMain.Text = FrmMain.Tag + " (An Active Directory inventory has not yet been performed)"
            End If
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the date combo from the entries whose forest column matches the selected forest,
    ''' then selects the first date and updates the title.
    ''' </summary>
    Public Sub UpdateInventoryDatesComboBox(lstInventoryInfo As List(Of List(Of String)))
        Dim lstInventoryEntryInfo As New List(Of String)

        Try
            ' An empty list only disables the date combo. Its existing items are neither cleared
            ' nor changed.
            If lstInventoryInfo.Count > 0 Then
                FrmMain.CBInventoryDatesByForest.Items.Clear()
                For Each lstInventoryEntryInfo In lstInventoryInfo
                    ' Both sides are trimmed, so padding stored around a forest name does not
                    ' prevent a match.
                    If lstInventoryEntryInfo.Item(2).Trim = FrmMain.CbInventoryForests.SelectedItem.ToString.Trim Then
                        FrmMain.CBInventoryDatesByForest.Items.Add(lstInventoryEntryInfo.Item(1))
                    End If
                Next
                ' If no entry matched the selected forest, the combo is empty and setting index 0
                ' throws. The error is logged and the title keeps its previous text.
                FrmMain.CBInventoryDatesByForest.SelectedIndex = 0
                FrmMain.Text = FrmMain.Tag + " (" + FrmMain.CbInventoryForests.SelectedItem + " - " + FrmMain.CBInventoryDatesByForest.SelectedItem + ")"
            Else
                FrmMain.CBInventoryDatesByForest.Enabled = False
            End If
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Selects, in both combos, the forest and the date of the inventory whose ID GetIDInventory
    ''' returns. An ID of zero or less leaves the current selections untouched.
    ''' </summary>
    Public Sub SelectLastInventory()
        Dim longIDInventory As Long
        Dim lstInventoryInfo As List(Of List(Of String))
        Dim strInventoryForestName, strInventoryDateDescription As String

        Try
            longIDInventory = SelectRecords.GetIDInventory()
            If longIDInventory > 0 Then
                lstInventoryInfo = SelectRecords.GetInventoryInfo()
                For Each selectedInventory As List(Of String) In lstInventoryInfo
                    ' Item(0) must hold a numeric string. A non-numeric value makes
                    ' Convert.ToInt64 throw, which ends the search and logs the error.
                    If longIDInventory = Convert.ToInt64(selectedInventory.Item(0)) Then
                        strInventoryDateDescription = selectedInventory.Item(1)
                        strInventoryForestName = selectedInventory.Item(2)
                        ' FindStringExact returns -1 when no item matches, and assigning -1 clears
                        ' the selection instead of throwing.
                        FrmMain.CbInventoryForests.SelectedIndex = FrmMain.CbInventoryForests.FindStringExact(strInventoryForestName)
                        ' The date is searched in the date combo as it stands after the forest has
                        ' been selected.
                        FrmMain.CBInventoryDatesByForest.SelectedIndex = FrmMain.CBInventoryDatesByForest.FindStringExact(strInventoryDateDescription)
                        ' Only the first entry with a matching ID is applied.
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Formats a whole number with the "N" pattern, using the group separators of the shared format
    ''' object. On failure the error is logged and an empty string is returned.
    ''' </summary>
    Public Function FormatIntNumber(ByVal intNumberToFormat As Long) As String
        Dim strFormatedNumber As String = ""

        Try
            ' The digit count is set on every call because FormatDoubleNumber changes the same
            ' shared object to 2. Without this reset, a value such as 1500 could come out with two
            ' decimals.
            nfiNumberFormatInfoToAply.NumberDecimalDigits = 0
            strFormatedNumber = intNumberToFormat.ToString("N", nfiNumberFormatInfoToAply)
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return strFormatedNumber
    End Function
    ''' <summary>
    ''' Formats a Double with exactly two decimals. For example, 3.14159 becomes "3.14" and 2
    ''' becomes "2.00", using the shared object's separators.
    ''' </summary>
    Public Function FormatDoubleNumber(ByVal intNumberToFormat As Double) As String
        Dim strFormatedNumber As String = ""

        Try
            nfiNumberFormatInfoToAply.NumberDecimalDigits = 2
            strFormatedNumber = intNumberToFormat.ToString("N", nfiNumberFormatInfoToAply)
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return strFormatedNumber
    End Function
    ''' <summary>
    ''' Maps a recipient display-type code to a label through a fixed Select Case table. Any code
    ''' not listed returns "Unknown". For example, 7 returns "Conference Room Mailbox".
    ''' </summary>
    Public Function GetExchangeRecipientDisplayType(ByVal longRecipientDisplayType As Long) As String
        Dim strExchangeRecipientDisplayType As String = "Unknown"

        Try
            ' Negative and positive codes are separate cases. For example, -1073739511 and
            ' 1073739511 both return "Synced USG As USG".
            Select Case longRecipientDisplayType
                Case -2147483642
                    strExchangeRecipientDisplayType = "Synced Mailbox User"
                Case -2147483391
                    strExchangeRecipientDisplayType = "Synced UDG As UDG"
                Case -2147483386
                    strExchangeRecipientDisplayType = "Synced UDG As Contact"
                Case -2147483130
                    strExchangeRecipientDisplayType = "Synced Public Folder"
                Case -2147482874
                    strExchangeRecipientDisplayType = "Synced Dynamic Distribution Group"
                Case -2147482106
                    strExchangeRecipientDisplayType = "Synced Remote Mail User"
                Case -2147481850
                    strExchangeRecipientDisplayType = "Synced Conference Room Mailbox"
                Case -2147481594
                    strExchangeRecipientDisplayType = "Synced Equipment Mailbox"
                Case -2147481343
                    strExchangeRecipientDisplayType = "Synced USG As UDG"
                Case -2147481338
                    strExchangeRecipientDisplayType = "Synced USG As Contact"
                Case -1073741818
                    strExchangeRecipientDisplayType = "ACL able Synced Mailbox User"
                Case -1073740282
                    strExchangeRecipientDisplayType = "ACL able Synced Remote Mail User"
                Case -1073739514
                    strExchangeRecipientDisplayType = "ACL able Synced USG As Contact"
                Case -1073739511
                    strExchangeRecipientDisplayType = "Synced USG As USG"
                Case 0
                    strExchangeRecipientDisplayType = "Mailbox User"
                Case 1
                    strExchangeRecipientDisplayType = "Distribution Group"
                Case 2
                    strExchangeRecipientDisplayType = "Public Folder"
                Case 3
                    strExchangeRecipientDisplayType = "Dynamic Distribution Group"
                Case 4
                    strExchangeRecipientDisplayType = "Organization"
                Case 5
                    strExchangeRecipientDisplayType = "Private Distribution List"
                Case 6
                    strExchangeRecipientDisplayType = "Remote Mail User"
                Case 7
                    strExchangeRecipientDisplayType = "Conference Room Mailbox"
                Case 8
                    strExchangeRecipientDisplayType = "Equipment Mailbox"
                Case 10
                    strExchangeRecipientDisplayType = "Arbitration Mailbox"
                Case 11
                    strExchangeRecipientDisplayType = "Mailbox Plan"
                Case 12
                    strExchangeRecipientDisplayType = "Linked User"
                Case 15
                    strExchangeRecipientDisplayType = "Room List"
                Case 1043741833
                    strExchangeRecipientDisplayType = "Security Distribution Group"
                Case 1073739511
                    strExchangeRecipientDisplayType = "Synced USG As USG"
                Case 1073739514
                    strExchangeRecipientDisplayType = "ACL able Synced USG As Contact"
                Case 1073741824
                    strExchangeRecipientDisplayType = "User Mailbox"
                Case 1073741830
                    strExchangeRecipientDisplayType = "ACL able Remote Mail User"
                Case 1073741833
                    strExchangeRecipientDisplayType = "Mail Universal Security Group"
            End Select
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return strExchangeRecipientDisplayType
    End Function
    ''' <summary>
    ''' Maps a recipient type-details code to a label. Each Case is 0 or a single power of two, so a
    ''' value that combines bits, such as 5, matches nothing and returns "Unknown".
    ''' </summary>
    Public Function GetExchangeRecipientTypeDetails(ByVal longRecipientTypeDetails As Long) As String
        Dim strRecipientTypeDetails As String = "Unknown"

        ' A negative input is treated by its absolute value, so -4 returns "Shared Mailbox". The
        ' negation sits outside the Try block, so an overflow on Long.MinValue reaches the caller
        ' unlogged.
        If longRecipientTypeDetails < 0 Then
            longRecipientTypeDetails = longRecipientTypeDetails * -1
        End If
        Try
            Select Case longRecipientTypeDetails
                Case 0
                    strRecipientTypeDetails = "None"
                Case 1
                    strRecipientTypeDetails = "User Mailbox"
                Case 2
                    strRecipientTypeDetails = "Linked Mailbox"
                Case 4
                    strRecipientTypeDetails = "Shared Mailbox"
                Case 8
                    strRecipientTypeDetails = "Legacy Mailbox"
                Case 16
                    strRecipientTypeDetails = "Room Mailbox"
                Case 32
                    strRecipientTypeDetails = "Equipment Mailbox"
                Case 64
                    strRecipientTypeDetails = "Mail Contact"
                Case 128
                    strRecipientTypeDetails = "Mail User"
                Case 256
                    strRecipientTypeDetails = "Mail Universal Distribution Group"
                Case 512
                    strRecipientTypeDetails = "Mail Non-Universal Distribution Group"
                Case 1024
                    strRecipientTypeDetails = "Mail Universal Security Group"
                Case 2048
                    strRecipientTypeDetails = "Dynamic Distribution Group"
                Case 4096
                    strRecipientTypeDetails = "Public Folder"
                Case 8192
                    strRecipientTypeDetails = "System Attendant Mailbox"
                Case 16384
                    strRecipientTypeDetails = "System Mailbox"
                Case 32768
                    strRecipientTypeDetails = "Cross-Forest Mail Contact"
                Case 65536
                    strRecipientTypeDetails = "User"
                Case 131072
                    strRecipientTypeDetails = "Contact"
                Case 262144
                    strRecipientTypeDetails = "Universal Distribution Group"
                Case 524288
                    strRecipientTypeDetails = "Universal Security Group"
                Case 1048576
                    strRecipientTypeDetails = "Non-Universal Group"
                Case 2097152
                    strRecipientTypeDetails = "Disabled User"
                Case 4194304
                    strRecipientTypeDetails = "Microsoft Exchange"
                Case 8388608
                    strRecipientTypeDetails = "Arbitration Mailbox"
                Case 16777216
                    strRecipientTypeDetails = "Mailbox Plan"
                Case 33554432
                    strRecipientTypeDetails = "Linked User"
                Case 268435456
                    strRecipientTypeDetails = "Room List"
                Case 536870912
                    strRecipientTypeDetails = "Discovery Mailbox"
                Case 1073741824
                    strRecipientTypeDetails = "Role Group"
                ' From this Case on, the values are larger than the Integer range, which is why
                ' the parameter is a Long. 2147483648 is 2 to the power 31.
                Case 2147483648
                    strRecipientTypeDetails = "Remote User Mailbox"
                Case 4294967296
                    strRecipientTypeDetails = "Computer"
                Case 8589934592
                    strRecipientTypeDetails = "Remote Room Mailbox"
                Case 17179869184
                    strRecipientTypeDetails = "Remote Equipment Mailbox"
                Case 34359738368
                    strRecipientTypeDetails = "Remote Shared Mailbox"
                Case 68719476736
                    strRecipientTypeDetails = "Public Folder Mailbox"
                Case 137438953472
                    strRecipientTypeDetails = "Team Mailbox"
                Case 274877906944
                    strRecipientTypeDetails = "Remote Team Mailbox"
                Case 549755813888
                    strRecipientTypeDetails = "Monitoring Mailbox"
                Case 1099511627776
                    strRecipientTypeDetails = "Group Mailbox"
                Case 2199023255552
                    strRecipientTypeDetails = "Linked Room Mailbox"
                Case 4398046511104
                    strRecipientTypeDetails = "Audit Log Mailbox"
                Case 8796093022208
                    strRecipientTypeDetails = "Remote Group Mailbox"
                Case 17592186044416
                    strRecipientTypeDetails = "Scheduling Mailbox"
                Case 35184372088832
                    strRecipientTypeDetails = "Guest Mail User"
                Case 70368744177664
                    strRecipientTypeDetails = "Auxiliary Audit Log Mailbox"
                Case 140737488355328
                    strRecipientTypeDetails = "Supervisory Review Policy Mailbox"
            End Select
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return strRecipientTypeDetails
    End Function
    ''' <summary>
    ''' Builds an " &amp; "-joined description of the flags set in the value. An input of 0, or one
    ''' with no recognised bits, returns an empty string.
    ''' </summary>
    Public Function GetExchangeRemoteRecipientType(ByVal longRemoteRecipientType As Long) As String
        Dim strRemoteRecipientTypes As String = ""

        Try
            ' The exact value 96 is handled first. The label is set and the value cleared to 0, so
            ' none of the later checks can add to it, and the result is just "Shared Mailbox".
            If longRemoteRecipientType = 96 Then
                strRemoteRecipientTypes = "Shared Mailbox"
                longRemoteRecipientType = longRemoteRecipientType - 96
            End If
            If (longRemoteRecipientType And 1) <> 0 Then
                If strRemoteRecipientTypes.Length > 0 Then
                    ' ChrW(160) is a non-breaking space, which keeps the label and its bracketed
                    ' part together when the text wraps.
                    strRemoteRecipientTypes = strRemoteRecipientTypes + " & Provisioned Mailbox" + ChrW(160) + "(Cloud Mailbox)"
                Else
                    strRemoteRecipientTypes = "Provisioned Mailbox" + ChrW(160) + "(Cloud Mailbox)"
                End If
            End If
            If (longRemoteRecipientType And 2) <> 0 Then
                If strRemoteRecipientTypes.Length > 0 Then
                    strRemoteRecipientTypes = strRemoteRecipientTypes + " & Provisioned Archive" + ChrW(160) + "(Cloud Archive)"
                Else
                    strRemoteRecipientTypes = "Provisioned Archive" + ChrW(160) + "(Cloud Archive)"
                End If
            End If
            ' Example: an input of 5 sets bits 1 and 4 and yields "Provisioned Mailbox (Cloud
            ' Mailbox) & Migrated (User Mailbox)".
            If (longRemoteRecipientType And 4) <> 0 Then
                If strRemoteRecipientTypes.Length > 0 Then
                    strRemoteRecipientTypes = strRemoteRecipientTypes + " & Migrated (User Mailbox)"
                Else
                    strRemoteRecipientTypes = "Migrated (User Mailbox)"
                End If
            End If
            If (longRemoteRecipientType And 8) <> 0 Then
                If strRemoteRecipientTypes.Length > 0 Then
                    strRemoteRecipientTypes = strRemoteRecipientTypes + " & Deprovision Mailbox"
                Else
                    strRemoteRecipientTypes = "Deprovision Mailbox"
                End If
            End If
            If (longRemoteRecipientType And 16) <> 0 Then
                If strRemoteRecipientTypes.Length > 0 Then
                    strRemoteRecipientTypes = strRemoteRecipientTypes + " & Deprovision Archive"
                Else
                    strRemoteRecipientTypes = "Deprovision Archive"
                End If
            End If
            ' Bits 32 and 64 are read as one two-bit field rather than as separate flags. 32 means
            ' Room, 64 means Equipment and 96 means Shared. For example, 97 gives "Provisioned
            ' Mailbox (Cloud Mailbox) & Shared Mailbox".
            If (longRemoteRecipientType And 96) = 32 Then
                If strRemoteRecipientTypes.Length > 0 Then
                    strRemoteRecipientTypes = strRemoteRecipientTypes + " & Room Mailbox"
                Else
                    strRemoteRecipientTypes = "Room Mailbox"
                End If
            End If
            If (longRemoteRecipientType And 96) = 64 Then
                If strRemoteRecipientTypes.Length > 0 Then
                    strRemoteRecipientTypes = strRemoteRecipientTypes + " & Equipment Mailbox"
                Else
                    strRemoteRecipientTypes = "Equipment Mailbox"
                End If
            End If
            If (longRemoteRecipientType And 96) = 96 Then
                If strRemoteRecipientTypes.Length > 0 Then
                    strRemoteRecipientTypes = strRemoteRecipientTypes + " & Shared Mailbox"
                Else
                    strRemoteRecipientTypes = "Shared Mailbox"
                End If
            End If
            ' No bit above 128 is tested, so higher bits are ignored.
            If (longRemoteRecipientType And 128) <> 0 Then
                If strRemoteRecipientTypes.Length > 0 Then
                    strRemoteRecipientTypes = strRemoteRecipientTypes + " & Team Mailbox"
                Else
                    strRemoteRecipientTypes = "Team Mailbox"
                End If
            End If
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return strRemoteRecipientTypes
    End Function

    ''' <summary>
    ''' Marks every item in the list view as selected, working by index.
    ''' </summary>
    Public Sub SelectAllLVItems(lvListViewToSelectFrom As ListView)
        Try
            For intIndex As Integer = 0 To lvListViewToSelectFrom.Items.Count - 1
                lvListViewToSelectFrom.Items(intIndex).Selected = True
            Next
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the selected rows to the clipboard as semicolon-separated text. A header row of
    ''' column titles comes first, then one line per selected item. Columns start at intFirstColumn,
    ''' and nothing is copied when no item is selected.
    ''' </summary>
    Public Sub CopyLVItemsToClipboard(lvListViewToCopyFrom As ListView, Optional intFirstColumn As Integer = 0)
        Dim intListViewItemIndex, intListViewItemColumnOrder As Integer
        Dim strDataToCopyToClipboard As String = ""

        Try
            If lvListViewToCopyFrom.SelectedItems.Count > 0 Then
                ' The loop stops one column before the last, so that every field except the last
                ' is followed by ";".
                For intListViewItemColumnOrder = intFirstColumn To lvListViewToCopyFrom.Columns.Count - 2
                    ' Numeric texts are written as they are and all other texts are wrapped in
                    ' double quotes. With columns Name and Size, the header becomes "Name";Size
                    ' only if Size is numeric, otherwise "Name";"Size".
                    If IsNumeric(lvListViewToCopyFrom.Columns(intListViewItemColumnOrder).Text) Then
                        strDataToCopyToClipboard = strDataToCopyToClipboard + lvListViewToCopyFrom.Columns(intListViewItemColumnOrder).Text
                    Else
                        strDataToCopyToClipboard = strDataToCopyToClipboard + ControlChars.Quote + lvListViewToCopyFrom.Columns(intListViewItemColumnOrder).Text + ControlChars.Quote
                    End If
                    strDataToCopyToClipboard = strDataToCopyToClipboard + ";"
                Next
                ' After the For loop the counter equals Columns.Count - 1, so this writes the last
                ' column without a trailing semicolon. If intFirstColumn is past the last column,
                ' the index is out of range and the error is logged with nothing copied.
                If IsNumeric(lvListViewToCopyFrom.Columns(intListViewItemColumnOrder).Text) Then
                    strDataToCopyToClipboard = strDataToCopyToClipboard + lvListViewToCopyFrom.Columns(intListViewItemColumnOrder).Text
                Else
                    strDataToCopyToClipboard = strDataToCopyToClipboard + ControlChars.Quote + lvListViewToCopyFrom.Columns(intListViewItemColumnOrder).Text + ControlChars.Quote
                End If
                strDataToCopyToClipboard = strDataToCopyToClipboard + ControlChars.NewLine
                ' Rows follow the SelectedItems order. Columns follow the index order of the
                ' Columns collection, not the order in which they are displayed.
                For intListViewItemIndex = 0 To lvListViewToCopyFrom.SelectedItems.Count - 1
                    For intListViewItemColumnOrder = intFirstColumn To lvListViewToCopyFrom.Columns.Count - 2
                        ' SubItems(0) is the item's own text. An item with fewer subitems than
                        ' there are columns throws, and the whole copy is abandoned.
                        If IsNumeric(lvListViewToCopyFrom.SelectedItems(intListViewItemIndex).SubItems(intListViewItemColumnOrder).Text) Then
                            strDataToCopyToClipboard = strDataToCopyToClipboard + lvListViewToCopyFrom.SelectedItems(intListViewItemIndex).SubItems(intListViewItemColumnOrder).Text
                        Else
                            strDataToCopyToClipboard = strDataToCopyToClipboard + ControlChars.Quote + lvListViewToCopyFrom.SelectedItems(intListViewItemIndex).SubItems(intListViewItemColumnOrder).Text + ControlChars.Quote
                        End If
                        strDataToCopyToClipboard = strDataToCopyToClipboard + ";"
                    Next
                    If IsNumeric(lvListViewToCopyFrom.SelectedItems(intListViewItemIndex).SubItems(intListViewItemColumnOrder).Text) Then
                        strDataToCopyToClipboard = strDataToCopyToClipboard + lvListViewToCopyFrom.SelectedItems(intListViewItemIndex).SubItems(intListViewItemColumnOrder).Text
                    Else
                        strDataToCopyToClipboard = strDataToCopyToClipboard + ControlChars.Quote + lvListViewToCopyFrom.SelectedItems(intListViewItemIndex).SubItems(intListViewItemColumnOrder).Text + ControlChars.Quote
                    End If
                    strDataToCopyToClipboard = strDataToCopyToClipboard + ControlChars.NewLine
                Next
                ' The clipboard is written only after the whole text has been built, so a failure
                ' part-way leaves the clipboard unchanged.
                Clipboard.SetText(strDataToCopyToClipboard)
            End If
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the network, domain and user indicators on FrmMain and stores the two connection
    ''' results in the module-level flags that other code can read.
    ''' </summary>
    Public Sub UpdateConnectionStatus()
        Dim strUser As String

        Try
            boolComputerIsConnectedToANetwork = IsComputerConnectedToANetwork()
            boolComputerIsConnectedToADomain = IsComputerConnectedToADomain()
            strUser = GetLoggedUser()
            ' The user name is kept in the Tag as well as the Text because the tooltips below are
            ' set from the Tag.
            FrmMain.BtnComputerUser.Tag = strUser
            FrmMain.BtnComputerUser.Text = strUser
            If boolComputerIsConnectedToANetwork Then
                FrmMain.BtnConnectedToNetwork.Tag = "Network: Yes"
                FrmMain.BtnConnectedToNetwork.Text = "Network: Yes"
                ' Lime marks a connection and Yellow marks its absence. The same colour is applied
                ' to both the text and the icon.
                FrmMain.BtnConnectedToNetwork.ForeColor = Color.Lime
                FrmMain.BtnConnectedToNetwork.IconColor = Color.Lime
            Else
                FrmMain.BtnConnectedToNetwork.Tag = "Network: No"
                FrmMain.BtnConnectedToNetwork.Text = "Network: No"
                FrmMain.BtnConnectedToNetwork.ForeColor = Color.Yellow
                FrmMain.BtnConnectedToNetwork.IconColor = Color.Yellow
            End If
            If boolComputerIsConnectedToADomain Then
                FrmMain.BtnConnectedToDomain.Tag = "Domain: Yes"
                FrmMain.BtnConnectedToDomain.Text = "Domain: Yes"
                FrmMain.BtnConnectedToDomain.ForeColor = Color.Lime
                FrmMain.BtnConnectedToDomain.IconColor = Color.Lime
            Else
                FrmMain.BtnConnectedToDomain.Tag = "Domain: No"
                FrmMain.BtnConnectedToDomain.Text = "Domain: No"
                FrmMain.BtnConnectedToDomain.ForeColor = Color.Yellow
                FrmMain.BtnConnectedToDomain.IconColor = Color.Yellow
            End If
            FrmMain.TTFormControlsToolTips.SetToolTip(FrmMain.BtnComputerUser, FrmMain.BtnComputerUser.Tag)
            FrmMain.TTFormControlsToolTips.SetToolTip(FrmMain.BtnConnectedToDomain, FrmMain.BtnConnectedToDomain.Tag)
            FrmMain.TTFormControlsToolTips.SetToolTip(FrmMain.BtnConnectedToNetwork, FrmMain.BtnConnectedToNetwork.Tag)
            ' Processes pending window messages so the updated buttons repaint before the calling
            ' code continues.
            Application.DoEvents()
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

End Module
