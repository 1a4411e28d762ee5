' Produces the "unfilled attribute" part of the user executive summary and writes one such finding
' to a spreadsheet. GetUserAccountUnfilledAttributesInformation first builds eleven buckets, one
' per checked attribute, and gives each bucket the risk level and description that
' GetTestRiskLevel returns for it. It then walks every user once and files the user into each
' bucket whose attribute is blank, under either the enabled side or the disabled side.
' InsertUserAccountUnfilledAttributesStatInCell takes one of those buckets and writes its enabled
' users as a filtered table on a sheet named by report number, using the shared cell styles and
' the common report header routine. The bucket list from the first method is the state the second
' relies on, so the first must run before any bucket is rendered.
Imports SpreadsheetLight

Partial Module UsersExecutiveSummary
    ''' <summary>
    ''' Returns a fixed list of eleven buckets, always in the order CN, DisplayName, Name,
    ''' ObjectCategory, ObjectClass, SAMAccountType, SAMAccountName, UserPrincipalName, ObjectSID,
    ''' PrimaryGroupID, UserAccountControl, whatever the input holds. An empty input list still
    ''' yields all eleven buckets, each with zero counts and empty user lists. A user with several
    ''' blank attributes is counted once in each matching bucket, so bucket totals can add up to
    ''' more than the number of users.
    ''' </summary>
    Public Function GetUserAccountUnfilledAttributesInformation(ByVal lstClUserAttributes As List(Of ClassUserAttributes)) As List(Of ClassUserAccountUnfilledAttributes)
        ' Created outside the Try so that the list as built so far is still returned if an
        ' exception is logged part-way through.
        Dim lst As List(Of ClassUserAccountUnfilledAttributes) = New List(Of ClassUserAccountUnfilledAttributes)
        Try
            ' Reused for every bucket: each GetTestRiskLevel call replaces it before the next
            ' element copies its enabled and disabled risk values.
            Dim clTestRiskLevel As ClassRiskLevelAndDescription

            ' The second key, "Unfilled_" followed by the upper-cased attribute, selects the risk
            ' entry for this attribute; the third argument is passed empty for every bucket.
            clTestRiskLevel = GetTestRiskLevel("USER", "Unfilled_CN", "")
            ' Counts start at zero and both user lists start empty so the loop below can increment
            ' and add without null checks; the report links are left empty here.
            Dim UnfilledAttributesElement As ClassUserAccountUnfilledAttributes = New ClassUserAccountUnfilledAttributes With {
                .UserAccountUnfilledAttributes_Attribute = "CN",
                .UserAccountUnfilledAttributes_Description = "Unfilled User Attribute - CN",
                .UserAccountUnfilledAttributes_Enabled = 0,
                .UserAccountUnfilledAttributes_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountUnfilledAttributes_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountUnfilledAttributes_Enabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Enabled = New List(Of ClassUserAttributes),
                .UserAccountUnfilledAttributes_Disabled = 0,
                .UserAccountUnfilledAttributes_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountUnfilledAttributes_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountUnfilledAttributes_Disabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Disabled = New List(Of ClassUserAttributes)
                }
            ' Each bucket is added right after it is built, and the variable is then pointed at a
            ' new object, so the list holds eleven distinct instances rather than one shared
            ' reference.
            lst.Add(UnfilledAttributesElement)

            ' Same pattern as the CN bucket; only the risk key, the attribute label and the
            ' description change.
            clTestRiskLevel = GetTestRiskLevel("USER", "Unfilled_DISPLAYNAME", "")
            UnfilledAttributesElement = New ClassUserAccountUnfilledAttributes With {
                .UserAccountUnfilledAttributes_Attribute = "DisplayName",
                .UserAccountUnfilledAttributes_Description = "Unfilled User Attribute - DisplayName",
                .UserAccountUnfilledAttributes_Enabled = 0,
                .UserAccountUnfilledAttributes_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountUnfilledAttributes_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountUnfilledAttributes_Enabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Enabled = New List(Of ClassUserAttributes),
                .UserAccountUnfilledAttributes_Disabled = 0,
                .UserAccountUnfilledAttributes_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountUnfilledAttributes_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountUnfilledAttributes_Disabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Disabled = New List(Of ClassUserAttributes)
                }
            lst.Add(UnfilledAttributesElement)

            clTestRiskLevel = GetTestRiskLevel("USER", "Unfilled_NAME", "")
            UnfilledAttributesElement = New ClassUserAccountUnfilledAttributes With {
                .UserAccountUnfilledAttributes_Attribute = "Name",
                .UserAccountUnfilledAttributes_Description = "Unfilled User Attribute - Name",
                .UserAccountUnfilledAttributes_Enabled = 0,
                .UserAccountUnfilledAttributes_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountUnfilledAttributes_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountUnfilledAttributes_Enabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Enabled = New List(Of ClassUserAttributes),
                .UserAccountUnfilledAttributes_Disabled = 0,
                .UserAccountUnfilledAttributes_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountUnfilledAttributes_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountUnfilledAttributes_Disabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Disabled = New List(Of ClassUserAttributes)
                }
            lst.Add(UnfilledAttributesElement)

            clTestRiskLevel = GetTestRiskLevel("USER", "Unfilled_OBJECTCATEGORY", "")
            UnfilledAttributesElement = New ClassUserAccountUnfilledAttributes With {
                .UserAccountUnfilledAttributes_Attribute = "ObjectCategory",
                .UserAccountUnfilledAttributes_Description = "Unfilled User Attribute - ObjectCategory",
                .UserAccountUnfilledAttributes_Enabled = 0,
                .UserAccountUnfilledAttributes_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountUnfilledAttributes_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountUnfilledAttributes_Enabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Enabled = New List(Of ClassUserAttributes),
                .UserAccountUnfilledAttributes_Disabled = 0,
                .UserAccountUnfilledAttributes_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountUnfilledAttributes_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountUnfilledAttributes_Disabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Disabled = New List(Of ClassUserAttributes)
                }
            lst.Add(UnfilledAttributesElement)

            clTestRiskLevel = GetTestRiskLevel("USER", "Unfilled_OBJECTCLASS", "")
            UnfilledAttributesElement = New ClassUserAccountUnfilledAttributes With {
                .UserAccountUnfilledAttributes_Attribute = "ObjectClass",
                .UserAccountUnfilledAttributes_Description = "Unfilled User Attribute - ObjectClass",
                .UserAccountUnfilledAttributes_Enabled = 0,
                .UserAccountUnfilledAttributes_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountUnfilledAttributes_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountUnfilledAttributes_Enabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Enabled = New List(Of ClassUserAttributes),
                .UserAccountUnfilledAttributes_Disabled = 0,
                .UserAccountUnfilledAttributes_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountUnfilledAttributes_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountUnfilledAttributes_Disabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Disabled = New List(Of ClassUserAttributes)
                }
            lst.Add(UnfilledAttributesElement)

            ' SAMAccountType is checked as a string later in the loop, so this bucket fills when
            ' that field trims to empty, not when it is zero.
            clTestRiskLevel = GetTestRiskLevel("USER", "Unfilled_SAMACCOUNTTYPE", "")
            UnfilledAttributesElement = New ClassUserAccountUnfilledAttributes With {
                .UserAccountUnfilledAttributes_Attribute = "SAMAccountType",
                .UserAccountUnfilledAttributes_Description = "Unfilled User Attribute - SAMAccountType",
                .UserAccountUnfilledAttributes_Enabled = 0,
                .UserAccountUnfilledAttributes_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountUnfilledAttributes_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountUnfilledAttributes_Enabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Enabled = New List(Of ClassUserAttributes),
                .UserAccountUnfilledAttributes_Disabled = 0,
                .UserAccountUnfilledAttributes_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountUnfilledAttributes_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountUnfilledAttributes_Disabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Disabled = New List(Of ClassUserAttributes)
                }
            lst.Add(UnfilledAttributesElement)

            clTestRiskLevel = GetTestRiskLevel("USER", "Unfilled_SAMACCOUNTNAME", "")
            UnfilledAttributesElement = New ClassUserAccountUnfilledAttributes With {
                .UserAccountUnfilledAttributes_Attribute = "SAMAccountName",
                .UserAccountUnfilledAttributes_Description = "Unfilled User Attribute - SAMAccountName",
                .UserAccountUnfilledAttributes_Enabled = 0,
                .UserAccountUnfilledAttributes_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountUnfilledAttributes_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountUnfilledAttributes_Enabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Enabled = New List(Of ClassUserAttributes),
                .UserAccountUnfilledAttributes_Disabled = 0,
                .UserAccountUnfilledAttributes_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountUnfilledAttributes_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountUnfilledAttributes_Disabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Disabled = New List(Of ClassUserAttributes)
                }
            lst.Add(UnfilledAttributesElement)

            clTestRiskLevel = GetTestRiskLevel("USER", "Unfilled_USERPRINCIPALNAME", "")
            UnfilledAttributesElement = New ClassUserAccountUnfilledAttributes With {
                .UserAccountUnfilledAttributes_Attribute = "UserPrincipalName",
                .UserAccountUnfilledAttributes_Description = "Unfilled User Attribute - UserPrincipalName",
                .UserAccountUnfilledAttributes_Enabled = 0,
                .UserAccountUnfilledAttributes_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountUnfilledAttributes_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountUnfilledAttributes_Enabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Enabled = New List(Of ClassUserAttributes),
                .UserAccountUnfilledAttributes_Disabled = 0,
                .UserAccountUnfilledAttributes_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountUnfilledAttributes_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountUnfilledAttributes_Disabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Disabled = New List(Of ClassUserAttributes)
                }
            lst.Add(UnfilledAttributesElement)

            ' ObjectSID is tested as a string too; a SID stored in any non-blank form counts as
            ' filled.
            clTestRiskLevel = GetTestRiskLevel("USER", "Unfilled_OBJECTSID", "")
            UnfilledAttributesElement = New ClassUserAccountUnfilledAttributes With {
                .UserAccountUnfilledAttributes_Attribute = "ObjectSID",
                .UserAccountUnfilledAttributes_Description = "Unfilled User Attribute - ObjectSID",
                .UserAccountUnfilledAttributes_Enabled = 0,
                .UserAccountUnfilledAttributes_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountUnfilledAttributes_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountUnfilledAttributes_Enabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Enabled = New List(Of ClassUserAttributes),
                .UserAccountUnfilledAttributes_Disabled = 0,
                .UserAccountUnfilledAttributes_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountUnfilledAttributes_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountUnfilledAttributes_Disabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Disabled = New List(Of ClassUserAttributes)
                }
            lst.Add(UnfilledAttributesElement)

            clTestRiskLevel = GetTestRiskLevel("USER", "Unfilled_PRIMARYGROUPID", "")
            UnfilledAttributesElement = New ClassUserAccountUnfilledAttributes With {
                .UserAccountUnfilledAttributes_Attribute = "PrimaryGroupID",
                .UserAccountUnfilledAttributes_Description = "Unfilled User Attribute - PrimaryGroupID",
                .UserAccountUnfilledAttributes_Enabled = 0,
                .UserAccountUnfilledAttributes_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountUnfilledAttributes_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountUnfilledAttributes_Enabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Enabled = New List(Of ClassUserAttributes),
                .UserAccountUnfilledAttributes_Disabled = 0,
                .UserAccountUnfilledAttributes_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountUnfilledAttributes_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountUnfilledAttributes_Disabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Disabled = New List(Of ClassUserAttributes)
                }
            lst.Add(UnfilledAttributesElement)

            ' This is the only bucket whose test in the loop is numeric: it fills when
            ' USERACCOUNTCONTROL equals zero rather than when a string is blank.
            clTestRiskLevel = GetTestRiskLevel("USER", "Unfilled_USERACCOUNTCONTROL", "")
            UnfilledAttributesElement = New ClassUserAccountUnfilledAttributes With {
                .UserAccountUnfilledAttributes_Attribute = "UserAccountControl",
                .UserAccountUnfilledAttributes_Description = "Unfilled User Attribute - UserAccountControl",
                .UserAccountUnfilledAttributes_Enabled = 0,
                .UserAccountUnfilledAttributes_Enabled_Risk = clTestRiskLevel.TestRiskLevel_Enabled,
                .UserAccountUnfilledAttributes_Enabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Enabled,
                .UserAccountUnfilledAttributes_Enabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Enabled = New List(Of ClassUserAttributes),
                .UserAccountUnfilledAttributes_Disabled = 0,
                .UserAccountUnfilledAttributes_Disabled_Risk = clTestRiskLevel.TestRiskLevel_Disabled,
                .UserAccountUnfilledAttributes_Disabled_RiskDescription = clTestRiskLevel.TestRiskDescription_Disabled,
                .UserAccountUnfilledAttributes_Disabled_ReportLink = String.Empty,
                .lstUserAccountUnfilledAttributes_Disabled = New List(Of ClassUserAttributes)
                }
            lst.Add(UnfilledAttributesElement)

            ' Holds the label of the bucket currently being tested; the Find lambdas read it when
            ' Find runs, so it must be assigned before each Find.
            Dim strUnfilledAttribute As String = String.Empty

            ' Every attribute test runs for every user in turn, so the work per user is constant
            ' and the counts reflect the whole input. Each string field is trimmed without a
            ' Nothing check, so each tested field is expected to hold a string. A Nothing value
            ' raises an exception that the Catch logs, and the users after it are then left
            ' uncounted.
            For Each ClUserAttributes As ClassUserAttributes In lstClUserAttributes
                ' The label must match the UserAccountUnfilledAttributes_Attribute text set above
                ' exactly, including case. If the two differ, Find returns Nothing and the
                ' increment below throws into the Catch.
                strUnfilledAttribute = "CN"
                ' Whitespace-only values count as unfilled, because the length is taken after
                ' trimming; for example " " trims to length 0, while "a" stays at length 1 and is
                ' skipped.
                If ClUserAttributes.CN.Trim.Length = 0 Then
                    ' The search runs only when the attribute is blank, so users with every
                    ' attribute filled cost no list searches.
                    UnfilledAttributesElement = lst.Find(Function(x) x.UserAccountUnfilledAttributes_Attribute = strUnfilledAttribute)
                    ' Only the exact value 1 marks the account as disabled; any other value,
                    ' including 0 or an unexpected number, is filed as enabled. For example, a
                    ' user with an empty CN and this flag at 1 raises CN's disabled count from 0
                    ' to 1 and is added to its disabled list.
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Disabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Disabled.Add(ClUserAttributes)
                    Else
                        ' The counter and the list are updated together, so each count always
                        ' equals the length of the matching user list.
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Enabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Enabled.Add(ClUserAttributes)
                    End If
                End If

                ' Each block after this one repeats the CN block for another attribute,
                ' reassigning the label first so that Find picks the right bucket.
                strUnfilledAttribute = "DisplayName"
                ' A user with both CN and DisplayName blank reaches this block as well, so that
                ' user appears in both buckets.
                If ClUserAttributes.DISPLAYNAME.Trim.Length = 0 Then
                    UnfilledAttributesElement = lst.Find(Function(x) x.UserAccountUnfilledAttributes_Attribute = strUnfilledAttribute)
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Disabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Disabled.Add(ClUserAttributes)
                    Else
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Enabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Enabled.Add(ClUserAttributes)
                    End If
                End If

                strUnfilledAttribute = "Name"
                If ClUserAttributes.NAME.Trim.Length = 0 Then
                    UnfilledAttributesElement = lst.Find(Function(x) x.UserAccountUnfilledAttributes_Attribute = strUnfilledAttribute)
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Disabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Disabled.Add(ClUserAttributes)
                    Else
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Enabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Enabled.Add(ClUserAttributes)
                    End If
                End If

                strUnfilledAttribute = "ObjectCategory"
                If ClUserAttributes.OBJECTCATEGORY.Trim.Length = 0 Then
                    UnfilledAttributesElement = lst.Find(Function(x) x.UserAccountUnfilledAttributes_Attribute = strUnfilledAttribute)
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Disabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Disabled.Add(ClUserAttributes)
                    Else
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Enabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Enabled.Add(ClUserAttributes)
                    End If
                End If

                strUnfilledAttribute = "ObjectClass"
                If ClUserAttributes.OBJECTCLASS.Trim.Length = 0 Then
                    UnfilledAttributesElement = lst.Find(Function(x) x.UserAccountUnfilledAttributes_Attribute = strUnfilledAttribute)
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Disabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Disabled.Add(ClUserAttributes)
                    Else
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Enabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Enabled.Add(ClUserAttributes)
                    End If
                End If

                ' SAMACCOUNTTYPE is held as a string here, so a numeric type that has been stored
                ' as text is filled unless it trims to empty.
                strUnfilledAttribute = "SAMAccountType"
                If ClUserAttributes.SAMACCOUNTTYPE.Trim.Length = 0 Then
                    UnfilledAttributesElement = lst.Find(Function(x) x.UserAccountUnfilledAttributes_Attribute = strUnfilledAttribute)
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Disabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Disabled.Add(ClUserAttributes)
                    Else
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Enabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Enabled.Add(ClUserAttributes)
                    End If
                End If

                strUnfilledAttribute = "SAMAccountName"
                If ClUserAttributes.SAMACCOUNTNAME.Trim.Length = 0 Then
                    UnfilledAttributesElement = lst.Find(Function(x) x.UserAccountUnfilledAttributes_Attribute = strUnfilledAttribute)
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Disabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Disabled.Add(ClUserAttributes)
                    Else
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Enabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Enabled.Add(ClUserAttributes)
                    End If
                End If

                strUnfilledAttribute = "UserPrincipalName"
                If ClUserAttributes.USERPRINCIPALNAME.Trim.Length = 0 Then
                    UnfilledAttributesElement = lst.Find(Function(x) x.UserAccountUnfilledAttributes_Attribute = strUnfilledAttribute)
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Disabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Disabled.Add(ClUserAttributes)
                    Else
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Enabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Enabled.Add(ClUserAttributes)
                    End If
                End If

                strUnfilledAttribute = "ObjectSID"
                If ClUserAttributes.OBJECTSID.Trim.Length = 0 Then
                    UnfilledAttributesElement = lst.Find(Function(x) x.UserAccountUnfilledAttributes_Attribute = strUnfilledAttribute)
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Disabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Disabled.Add(ClUserAttributes)
                    Else
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Enabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Enabled.Add(ClUserAttributes)
                    End If
                End If

                ' PRIMARYGROUPID is likewise compared as text; any non-blank text, including "0",
                ' counts as filled.
                strUnfilledAttribute = "PrimaryGroupID"
                If ClUserAttributes.PRIMARYGROUPID.Trim.Length = 0 Then
                    UnfilledAttributesElement = lst.Find(Function(x) x.UserAccountUnfilledAttributes_Attribute = strUnfilledAttribute)
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Disabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Disabled.Add(ClUserAttributes)
                    Else
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Enabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Enabled.Add(ClUserAttributes)
                    End If
                End If

                ' Unlike the blocks above, this test compares a number: an account with
                ' USERACCOUNTCONTROL = 0 is treated as unfilled, and the disabled flag is still
                ' read from UAC_02_ACCOUNTDISABLE to pick the side.
                strUnfilledAttribute = "UserAccountControl"
                ' Because a control value of 0 is tested here while UAC_02_ACCOUNTDISABLE is read
                ' separately, the side chosen depends only on that flag field, not on this value.
                If ClUserAttributes.USERACCOUNTCONTROL = 0 Then
                    UnfilledAttributesElement = lst.Find(Function(x) x.UserAccountUnfilledAttributes_Attribute = strUnfilledAttribute)
                    If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Disabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Disabled.Add(ClUserAttributes)
                    Else
                        UnfilledAttributesElement.UserAccountUnfilledAttributes_Enabled += 1
                        UnfilledAttributesElement.lstUserAccountUnfilledAttributes_Enabled.Add(ClUserAttributes)
                    End If
                End If
            Next
        Catch ex As Exception
            ' Errors are logged under this method's own name with the kind "Function"; nothing is
            ' rethrown, so callers always receive a list.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        ' After a failure this may hold fewer than eleven buckets, or complete buckets whose
        ' counts stop at the failing user.
        Return lst
    End Function

    ''' <summary>
    ''' Writes the enabled users of a single bucket as a table on the sheet "U(n)", with n taken
    ''' from intUserReportNumber. The disabled list is not written by this method. intReferenceRow
    ''' is only passed on to InsertReportHeader_ and defaults to 0.
    ''' </summary>
    Public Sub InsertUserAccountUnfilledAttributesStatInCell(xlsxSDFile As SLDocument, ClUserAccountUnfilledAttributes As ClassUserAccountUnfilledAttributes, ByVal strReportTitle As String, ByVal intUserReportNumber As Integer, Optional ByVal intReferenceRow As Integer = 0)
        Try
            Dim i As Integer, j As Integer
            Dim strSheetName As String

            i = 0
            j = 0

            ' The sheet name depends only on the report number, so two calls with the same number
            ' write to the same sheet and overwrite the same cells from row 4 down.
            strSheetName = "U(" & intUserReportNumber.ToString & ")"
            ' Gives a 1-based running number in column 1, independent of the sheet row; the first
            ' user gets 1 on row 5.
            Dim serialNumber As Integer = 0

            ' SelectWorksheet returns False when the sheet does not exist, and the new sheet is
            ' then added so that the writes below have a target.
            If xlsxSDFile.SelectWorksheet(strSheetName) = False Then
                xlsxSDFile.AddWorksheet(strSheetName)
            End If

            ' Rows 1 to 3 are left free for the report header written after the table, so the
            ' column headings sit on row 4.
            i += 4
            j = 1

            ' Six headings go in columns 1 to 6, and j ends at 6, which later calls use as the
            ' table's last column.
            xlsxSDFile.SetCellValue(i, j, "#")
            j += 1
            xlsxSDFile.SetCellValue(i, j, "SAM Account Name")
            j += 1
            xlsxSDFile.SetCellValue(i, j, "Name")
            j += 1
            xlsxSDFile.SetCellValue(i, j, "E-Mail")
            j += 1
            xlsxSDFile.SetCellValue(i, j, "Last Logon")
            j += 1
            xlsxSDFile.SetCellValue(i, j, "Description")
            ' Styles the heading cells of row 4 from column 1 to column j (6).
            xlsxSDFile.SetCellStyle(i, 1, i, j, stHeaderTableCellStyle)

            ' Each enabled user takes the next row, starting at row 5. With an empty list, i stays
            ' at 4 and only the headings are written.
            For Each ClUserAttributes As ClassUserAttributes In ClUserAccountUnfilledAttributes.lstUserAccountUnfilledAttributes_Enabled
                i += 1
                serialNumber += 1
                j = 1
                ' j is reset to 1 for each row so the six values line up under their headings and
                ' j is back at 6 when the row ends.
                xlsxSDFile.SetCellValue(i, j, serialNumber)
                j += 1
                xlsxSDFile.SetCellValue(i, j, ClUserAttributes.SAMACCOUNTNAME)
                j += 1
                xlsxSDFile.SetCellValue(i, j, ClUserAttributes.NAME)
                j += 1
                xlsxSDFile.SetCellValue(i, j, ClUserAttributes.MAIL)
                j += 1
                ' The Last Logon cell takes what GetLastLogOn returns from both the LASTLOGON and
                ' LASTLOGONTIMESTAMP fields.
                xlsxSDFile.SetCellValue(i, j, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))
                j += 1
                xlsxSDFile.SetCellValue(i, j, ClUserAttributes.DESCRIPTION)

                ' The shading follows the sheet row number, not the serial number: the first data
                ' row is 5, which is odd and gets the odd style, and row 6 gets the even style.
                If i Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(i, 1, i, j, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(i, 1, i, j, stOddRowCellStyle)
                End If
            Next

            ' Runs after the table so that j already holds the last column (6), which is passed as
            ' the header's end column along with the title and strUserES.
            InsertReportHeader_(xlsxSDFile, strReportTitle, strUserES, 1, j, 3, intReferenceRow)
            ' Keeps rows 1 to 4, the report header and the column headings, in view while
            ' scrolling, with no columns frozen.
            xlsxSDFile.FreezePanes(4, 0)
            ' The filter covers row 4 through the last written row i. With no users, i is 4 and
            ' the filter covers the heading row alone.
            xlsxSDFile.Filter(4, 1, i, j)

            ' Sizes columns 1 to 6 to their content before the fixed widths below override the
            ' first one or two.
            xlsxSDFile.AutoFitColumn(1, j)

            ' Column 1 is always set to width 7. Column 2 is widened to 15 only when the two
            ' auto-fitted widths together are under 22; for example 4 + 12 = 16 triggers it, while
            ' 5 + 20 = 25 leaves column 2 as auto-fitted.
            If xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2) < 22 Then
                xlsxSDFile.SetColumnWidth(1, 7)
                xlsxSDFile.SetColumnWidth(2, 15)
            Else
                xlsxSDFile.SetColumnWidth(1, 7)
            End If
        Catch ex As Exception
            ' Failures are logged with the kind "Procedure" and swallowed, so the sheet may be
            ' left with only some of its rows written.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
End Module
