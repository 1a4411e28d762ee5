''' <summary>
''' Inserts or fills in one row of the ADAttributeDesc table, keyed by attribute name without regard
''' to case, using the shared connection in PublicVariables.sqlDBConnection. The caller passes a
''' list of at least thirteen strings. Index 0 is the attribute name, and indexes 1 to 12 hold the
''' values for cn through rangeLower in the column order used below. A lookup decides whether to
''' insert a new row, update an existing one, or leave it alone, and only non-blank values are
''' written. Errors are logged through InsertErrorLog and not rethrown.
''' </summary>
Module UpdateRecords
    ''' <summary>
    ''' A null entry, or a list shorter than thirteen, throws on first access and the Catch logs it.
    ''' Nothing is written in that case, because every index is read before the insert or update
    ''' executes.
    ''' </summary>
    Public Sub UpdateTADAttributeDesc(ByVal lstParamObjectAttibuteSyntax As List(Of String))
        Try
            Dim _sqlcCommQueryText As String
            Dim _sqlqQuery As Microsoft.Data.Sqlite.SqliteDataReader
            Dim _actionToDO As String = "DoNothing"

            _sqlcCommQueryText = "SELECT attributeSyntax "
            _sqlcCommQueryText = _sqlcCommQueryText & "FROM ADAttributeDesc "
            ' UPPER on both sides makes the lookup case-insensitive, so a name passed as Cn
            ' matches a stored CN or cn.
            _sqlcCommQueryText = _sqlcCommQueryText & "WHERE UPPER(AttributeName) = @AttributeName; "

            Using _selectCmd As New Microsoft.Data.Sqlite.SqliteCommand(_sqlcCommQueryText, PublicVariables.sqlDBConnection)
                ' The uppercased name is bound as a parameter rather than concatenated into the
                ' SQL text.
                _selectCmd.Parameters.AddWithValue("@AttributeName", lstParamObjectAttibuteSyntax(0).ToUpper)
                _sqlqQuery = _selectCmd.ExecuteReader()
                ' Disposing the reader here closes it before the insert or update runs on the same
                ' connection.
                Using _sqlqQuery
                    ' If rows are found, the row is updated, unless any matching row already has a
                    ' non-null attributeSyntax; then the existing data is left untouched. If no
                    ' rows are found, a new row is inserted. So a row is updated only while its
                    ' attributeSyntax is still NULL.
                    If _sqlqQuery.HasRows Then
                        _actionToDO = "UpdateRecord"
                        Do While _sqlqQuery.Read()
                            If Not _sqlqQuery.IsDBNull(0) Then
                                _actionToDO = "DoNothing"
                            End If
                        Loop
                    Else
                        _actionToDO = "InsertRecord"
                    End If
                End Using
            End Using

            'Create Insert Record Action
            If _actionToDO = "InsertRecord" Then
                _sqlcCommQueryText = "Insert Into ADAttributeDesc ("
                Dim _commandText As String = "[AttributeName]"
                Dim _valuesCmdText As String = "@p0"
                ' A value that is empty or only spaces leaves its column out of the INSERT, so
                ' that column takes the table default rather than a blank string.
                If lstParamObjectAttibuteSyntax(1).Trim.Length > 0 Then
                    _commandText = _commandText & ",[cn]"
                    _valuesCmdText = _valuesCmdText & ",@p1"
                End If
                If lstParamObjectAttibuteSyntax(2).Trim.Length > 0 Then
                    _commandText = _commandText & ",[attributeSyntax]"
                    _valuesCmdText = _valuesCmdText & ",@p2"
                End If
                If lstParamObjectAttibuteSyntax(3).Trim.Length > 0 Then
                    _commandText = _commandText & ",[oMSyntax]"
                    _valuesCmdText = _valuesCmdText & ",@p3"
                End If
                If lstParamObjectAttibuteSyntax(4).Trim.Length > 0 Then
                    _commandText = _commandText & ",[PropertyType]"
                    _valuesCmdText = _valuesCmdText & ",@p4"
                End If
                If lstParamObjectAttibuteSyntax(5).Trim.Length > 0 Then
                    _commandText = _commandText & ",[attributeID]"
                    _valuesCmdText = _valuesCmdText & ",@p5"
                End If
                If lstParamObjectAttibuteSyntax(6).Trim.Length > 0 Then
                    _commandText = _commandText & ",[isSingleValued]"
                    _valuesCmdText = _valuesCmdText & ",@p6"
                End If
                If lstParamObjectAttibuteSyntax(7).Trim.Length > 0 Then
                    _commandText = _commandText & ",[adminDisplayName]"
                    _valuesCmdText = _valuesCmdText & ",@p7"
                End If
                If lstParamObjectAttibuteSyntax(8).Trim.Length > 0 Then
                    _commandText = _commandText & ",[adminDescription]"
                    _valuesCmdText = _valuesCmdText & ",@p8"
                End If
                If lstParamObjectAttibuteSyntax(9).Trim.Length > 0 Then
                    _commandText = _commandText & ",[isReplicated]"
                    _valuesCmdText = _valuesCmdText & ",@p9"
                End If
                If lstParamObjectAttibuteSyntax(10).Trim.Length > 0 Then
                    _commandText = _commandText & ",[isCritical]"
                    _valuesCmdText = _valuesCmdText & ",@p10"
                End If
                If lstParamObjectAttibuteSyntax(11).Trim.Length > 0 Then
                    _commandText = _commandText & ",[rangeUpper]"
                    _valuesCmdText = _valuesCmdText & ",@p11"
                End If
                If lstParamObjectAttibuteSyntax(12).Trim.Length > 0 Then
                    _commandText = _commandText & ",[rangeLower]"
                    _valuesCmdText = _valuesCmdText & ",@p12"
                End If
                ' For example, with only indexes 2 and 3 non-blank, the statement becomes Insert
                ' Into ADAttributeDesc ([AttributeName],[attributeSyntax],[oMSyntax]) Values
                ' (@p0,@p2,@p3);
                _sqlcCommQueryText = _sqlcCommQueryText & _commandText
                _sqlcCommQueryText = _sqlcCommQueryText & ") Values ("
                _sqlcCommQueryText = _sqlcCommQueryText & _valuesCmdText
                _sqlcCommQueryText = _sqlcCommQueryText & ");"
                Dim _insertCmd As New Microsoft.Data.Sqlite.SqliteCommand(_sqlcCommQueryText, PublicVariables.sqlDBConnection)
                ' All thirteen parameters are added whichever columns were chosen. Values are
                ' bound as the caller's untrimmed strings, and the name at @p0 keeps its original
                ' casing in the stored row.
                For i As Integer = 0 To 12
                    _insertCmd.Parameters.AddWithValue("@p" & i.ToString, lstParamObjectAttibuteSyntax(i))
                Next
                Dim withCnt As Long
                withCnt = _insertCmd.ExecuteNonQuery()
            End If

            'Create Update Record Action
            If _actionToDO = "UpdateRecord" Then
                Dim strUpdate As String = ""

                ' The SET list follows the same rule, with a comma added only once something comes
                ' before it. If only indexes 5 and 11 are non-blank, the clause is
                ' attributeID=@p5,rangeUpper=@p11.
                If lstParamObjectAttibuteSyntax(1).Trim.Length > 0 Then
                    strUpdate = strUpdate & "cn=@p1"
                End If
                If lstParamObjectAttibuteSyntax(2).Trim.Length > 0 Then
                    If strUpdate.Trim.Length > 0 Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & "attributeSyntax=@p2"
                End If
                If lstParamObjectAttibuteSyntax(3).Trim.Length > 0 Then
                    If strUpdate.Trim.Length > 0 Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & "oMSyntax=@p3"
                End If
                If lstParamObjectAttibuteSyntax(4).Trim.Length > 0 Then
                    If strUpdate.Trim.Length > 0 Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & "PropertyType=@p4"
                End If
                If lstParamObjectAttibuteSyntax(5).Trim.Length > 0 Then
                    If strUpdate.Trim.Length > 0 Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & "attributeID=@p5"
                End If
                If lstParamObjectAttibuteSyntax(6).Trim.Length > 0 Then
                    If strUpdate.Trim.Length > 0 Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & "isSingleValued=@p6"
                End If
                If lstParamObjectAttibuteSyntax(7).Trim.Length > 0 Then
                    If strUpdate.Trim.Length > 0 Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & "adminDisplayName=@p7"
                End If
                If lstParamObjectAttibuteSyntax(8).Trim.Length > 0 Then
                    If strUpdate.Trim.Length > 0 Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & "adminDescription=@p8"
                End If
                If lstParamObjectAttibuteSyntax(9).Trim.Length > 0 Then
                    If strUpdate.Trim.Length > 0 Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & "isReplicated=@p9"
                End If
                If lstParamObjectAttibuteSyntax(10).Trim.Length > 0 Then
                    If strUpdate.Trim.Length > 0 Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & "isCritical=@p10"
                End If
                If lstParamObjectAttibuteSyntax(11).Trim.Length > 0 Then
                    If strUpdate.Trim.Length > 0 Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & "rangeUpper=@p11"
                End If
                If lstParamObjectAttibuteSyntax(12).Trim.Length > 0 Then
                    If strUpdate.Trim.Length > 0 Then
                        strUpdate = strUpdate & ","
                    End If
                    strUpdate = strUpdate & "rangeLower=@p12"
                End If

                ' When every value is blank there is nothing to set, so no UPDATE runs and the row
                ' stays as it was.
                If strUpdate.Trim.Length > 0 Then
                    _sqlcCommQueryText = "Update ADAttributeDesc "
                    _sqlcCommQueryText = _sqlcCommQueryText & "Set " & strUpdate & " "
                    _sqlcCommQueryText = _sqlcCommQueryText & "Where "
                    ' Every row whose name matches without regard to case is updated, not just the
                    ' first one the lookup saw.
                    _sqlcCommQueryText = _sqlcCommQueryText & "UPPER(AttributeName) = @AttributeName; "
                    Dim _updateCmd As New Microsoft.Data.Sqlite.SqliteCommand(_sqlcCommQueryText, PublicVariables.sqlDBConnection)
                    For i As Integer = 1 To 12
                        _updateCmd.Parameters.AddWithValue("@p" & i.ToString, lstParamObjectAttibuteSyntax(i))
                    Next
                    _updateCmd.Parameters.AddWithValue("@AttributeName", lstParamObjectAttibuteSyntax(0).ToUpper)
                    Dim withCnt As Long
                    withCnt = _updateCmd.ExecuteNonQuery()
                End If
            End If

            ' Lets Windows Forms process pending window messages before returning, which keeps the
            ' interface responsive if this is called repeatedly on the UI thread.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            ' Any failure is only logged, so the caller cannot tell whether the row was written.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
End Module
