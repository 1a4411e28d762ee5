' Reads every user object of one inventory from the SQLite store and turns each one into a
' ClassUserAttributes record. GetUserAttributes builds a single pivot query that walks from the
' inventory through forest, domain, domain controller and object down to the attribute name and
' value tables. It runs that query on the module's shared connection sqlDBConnection for the
' inventory held in the module-level lngIDInventory. Each result row is then mapped by column
' ordinal onto a record, and text values become booleans, integers or defaults along the way. Any
' failure is logged through InsertErrorLog and rethrown, so callers get either the whole list or
' an exception.
Imports Microsoft.Data.Sqlite

Partial Module UsersExecutiveSummary
    ''' <summary>
    ''' Returns one record per distinct ObjectGUID, sorted case-insensitively by object name.
    ''' Neither the connection nor the inventory id is passed in, so sqlDBConnection must already be
    ''' open and lngIDInventory set before the call; Microsoft.Data.Sqlite refuses to execute on a
    ''' closed connection.
    ''' </summary>
    Private Function GetUserAttributes() As List(Of ClassUserAttributes)
        ' Filled one reader row at a time and handed back only when the reader has been read to
        ' the end without an exception.
        Dim lstUserAttributes As New List(Of ClassUserAttributes)
        ' Query construction, execution and mapping all sit inside this Try, so a failure at any
        ' step reaches the same logging path.
        Try
            ' Columns 0 and 1 come straight from the object. Every later column pivots one
            ' attribute: for each attribute row of the object, IIF yields that row's value when
            ' its name matches and '' otherwise, and the aggregate over the group collapses these
            ' into one value per object.
            Dim SQL As String = "SELECT O.IDAdObject AS IDAdObject, O.ObjectGUID as ObjectGUID "
            ' MAX works as a pivot because '' sorts below any non-empty text, so the one stored
            ' value wins. If a group holds several rows with the same attribute name, only the
            ' greatest in text order survives. The order of these lines fixes the ordinals read
            ' later, starting with ACCOUNTEXPIRES at ordinal 2.
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('ACCOUNTEXPIRES'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ACCOUNTEXPIRES "
            ' Ordinal 3, read after the initializer and reduced to a boolean there.
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('ACCOUNTLOCKED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ACCOUNTLOCKED "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('ADMINCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ADMINCOUNT "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('ALTRECIPIENT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ALTRECIPIENT "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('ALTRECIPIENTBL'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ALTRECIPIENTBL "
            ' Ordinal 7; a blank result is replaced by the text "0" during mapping.
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('BADPASSWORDTIME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS BADPASSWORDTIME "
            ' Uses SUM instead of MAX. SQLite's sum returns a floating value once any input is not
            ' an integer, and the '' from non-matching rows is text, so this column is read with
            ' GetDouble. For example, values 3 and 2 from two merged rows give 5.0, which the
            ' mapping converts to 5.
            SQL &= ", SUM(IIF(UPPER(AN.name)=UPPER('BADPWDCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS BADPWDCOUNT "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('CN'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS CN "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('DESCRIPTION'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS DESCRIPTION "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('DISPLAYNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS DISPLAYNAME "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('DISTINGUISHEDNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS DISTINGUISHEDNAME "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('HOMEMDB'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS HOMEMDB "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('ISCRITICALSYSTEMOBJECT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ISCRITICALSYSTEMOBJECT "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('LASTLOGON'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LASTLOGON "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('LASTLOGONTIMESTAMP'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LASTLOGONTIMESTAMP "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('LOCKOUTTIME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LOCKOUTTIME "
            ' Same SUM pattern as BADPWDCOUNT, read as a double at ordinal 18 and rounded to an
            ' integer in the initializer.
            SQL &= ", SUM(IIF(UPPER(AN.name)=UPPER('LOGONCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LOGONCOUNT "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('LOGONHOURS'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LOGONHOURS "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('MAIL'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MAIL "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('MAILNICKNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MAILNICKNAME "
            ' Ordinal 22, the only column that the initializer passes through SplitStringValues.
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('MANAGEDOBJECTS'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MANAGEDOBJECTS "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('NAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS NAME "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('OBJECTSID'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS OBJECTSID "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('PASSWORDEXPIRATIONDATE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PASSWORDEXPIRATIONDATE "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('PATH'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PATH "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('PRIMARYGROUPID'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PRIMARYGROUPID "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('PROTOCOLSETTINGS'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PROTOCOLSETTINGS "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('PUBLICDELEGATES'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PUBLICDELEGATES "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('PUBLICDELEGATESBL'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PUBLICDELEGATESBL "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('PWDLASTSET'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PWDLASTSET "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('SAMACCOUNTNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS SAMACCOUNTNAME "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('SAMACCOUNTTYPE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS SAMACCOUNTTYPE "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('SERVICEPRINCIPALNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS SERVICEPRINCIPALNAME "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('SHOWINADVANCEDVIEWONLY'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS SHOWINADVANCEDVIEWONLY "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('SIDHISTORY'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS SIDHISTORY "
            ' Ordinal 37. Only whether a value exists is used later; the content itself is never
            ' copied.
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('THUMBNAILPHOTO'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS THUMBNAILPHOTO "
            ' The 21 UAC_ flag columns take ordinals 38 to 58 in exactly this order, and each is
            ' converted with Convert.ToInt32. Each of them must therefore hold integer text for
            ' every user: if a flag is missing, its column holds '', the conversion throws, and
            ' the whole call fails.
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_02_ACCOUNTDISABLE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_02_ACCOUNTDISABLE "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_04_HOMEDIR_REQUIRED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_04_HOMEDIR_REQUIRED "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_05_LOCKOUT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_05_LOCKOUT "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_06_PASSWD_NOTREQD'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_06_PASSWD_NOTREQD "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_07_PASSWD_CANT_CHANGE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_07_PASSWD_CANT_CHANGE "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_10_NORMAL_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_10_NORMAL_ACCOUNT "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_12_INTERDOMAIN_TRUST_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_12_INTERDOMAIN_TRUST_ACCOUNT "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_13_WORKSTATION_TRUST_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_13_WORKSTATION_TRUST_ACCOUNT "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_14_SERVER_TRUST_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_14_SERVER_TRUST_ACCOUNT "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_17_DONT_EXPIRE_PASSWORD'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_17_DONT_EXPIRE_PASSWORD "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_18_MNS_LOGON_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_18_MNS_LOGON_ACCOUNT "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_19_SMARTCARD_REQUIRED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_19_SMARTCARD_REQUIRED "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_20_TRUSTED_FOR_DELEGATION'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_20_TRUSTED_FOR_DELEGATION "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_21_NOT_DELEGATED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_21_NOT_DELEGATED "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_22_USE_DES_KEY_ONLY'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_22_USE_DES_KEY_ONLY "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_23_DONT_REQ_PREAUTH'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_23_DONT_REQ_PREAUTH "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_24_PASSWORD_EXPIRED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_24_PASSWORD_EXPIRED "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_26_NO_AUTH_DATA_REQUIRED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_26_NO_AUTH_DATA_REQUIRED "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_27_PARTIAL_SECRETS_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_27_PARTIAL_SECRETS_ACCOUNT "
            ' USERACCOUNTCONTROL sits at ordinal 59; the next three columns, 60 to 62, are reduced
            ' to booleans after the initializer.
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('USERACCOUNTCONTROL'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS USERACCOUNTCONTROL "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('USERCANCHANGEPASSWORD'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS USERCANCHANGEPASSWORD "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('USERCERTIFICATE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS USERCERTIFICATE "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('USERPARAMETERS'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS USERPARAMETERS "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('USERPRINCIPALNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS USERPRINCIPALNAME "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('WHENCHANGED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS WHENCHANGED "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('WHENCREATED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS WHENCREATED "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('WWWHOMEPAGE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS WWWHOMEPAGE "
            ' The name is written in mixed case here and in uppercase in the IN list. Applying
            ' UPPER to both sides makes the match case-insensitive either way, although SQLite's
            ' UPPER folds only ASCII letters.
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('msNPAllowDialin'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSNPALLOWDIALIN "
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('objectCategory'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS OBJECTCATEGORY "
            ' The last column, ordinal 69. A column inserted anywhere above shifts every later
            ' ordinal in the mapping code, and the IN list must name the same attribute.
            SQL &= ", MAX(IIF(UPPER(AN.name)=UPPER('OBJECTCLASS'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS OBJECTCLASS "

            ' The chain of inner joins keeps only objects that can be reached from the selected
            ' inventory through a forest, a domain and a domain controller.
            SQL &= "FROM Inventory I "
            SQL &= "	INNER JOIN Forest F ON (I.IDInventory = F.IDInventory) "
            SQL &= "	INNER JOIN Domain D ON (F.IDForest = D.IDForest) "
            SQL &= "	INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) "
            ' Objects hang off a domain controller, so the same ObjectGUID can appear under
            ' several controllers of one inventory. The GROUP BY below folds all of them into one
            ' row, and the SUM columns then add their counts together.
            SQL &= "	INNER JOIN ADObject O ON (DC.IDDomainController = O.IDDomainController) "
            ' The schema class join supplies the class name that the WHERE clause filters on.
            SQL &= "	INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) "
            SQL &= "	INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) "
            SQL &= "	INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) "
            ' This is an inner join, so attribute rows without a matching AttributeValue row are
            ' dropped before the pivot sees them.
            SQL &= "	INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) "

            ' The module-level lngIDInventory is inserted into the text as a numeric literal
            ' through ToString.
            SQL &= "WHERE I.IDInventory  = " & lngIDInventory.ToString & " "
            ' Keeps only objects whose schema class name is USER, compared case-insensitively.
            SQL &= "	AND UPPER(SC.SchemaClassName) = UPPER('USER') "
            ' Restricts the attribute rows to the pivoted names, so other attributes never enter a
            ' group. A user that has none of these attributes produces no row at all and is absent
            ' from the list.
            SQL &= "   AND (UPPER(AN.Name) IN ( "
            SQL &= "   UPPER('ACCOUNTEXPIRES'), "
            SQL &= "   UPPER('ACCOUNTLOCKED'), "
            SQL &= "   UPPER('ADMINCOUNT'), "
            SQL &= "   UPPER('ALTRECIPIENT'), "
            SQL &= "   UPPER('ALTRECIPIENTBL'), "
            SQL &= "   UPPER('BADPASSWORDTIME'), "
            SQL &= "   UPPER('BADPWDCOUNT'), "
            SQL &= "   UPPER('CN'), "
            SQL &= "   UPPER('DESCRIPTION'), "
            SQL &= "   UPPER('DISPLAYNAME'), "
            SQL &= "   UPPER('DISTINGUISHEDNAME'), "
            SQL &= "   UPPER('HOMEMDB'), "
            SQL &= "   UPPER('ISCRITICALSYSTEMOBJECT'), "
            SQL &= "   UPPER('LASTLOGON'), "
            SQL &= "   UPPER('LASTLOGONTIMESTAMP'), "
            SQL &= "   UPPER('LOCKOUTTIME'), "
            SQL &= "   UPPER('LOGONCOUNT'), "
            SQL &= "   UPPER('LOGONHOURS'), "
            SQL &= "   UPPER('MAIL'), "
            SQL &= "   UPPER('MAILNICKNAME'), "
            SQL &= "   UPPER('MANAGEDOBJECTS'), "
            SQL &= "   UPPER('NAME'), "
            SQL &= "   UPPER('OBJECTSID'), "
            SQL &= "   UPPER('PASSWORDEXPIRATIONDATE'), "
            SQL &= "   UPPER('PATH'), "
            SQL &= "   UPPER('PRIMARYGROUPID'), "
            SQL &= "   UPPER('PROTOCOLSETTINGS'), "
            SQL &= "   UPPER('PUBLICDELEGATES'), "
            SQL &= "   UPPER('PUBLICDELEGATESBL'), "
            SQL &= "   UPPER('PWDLASTSET'), "
            SQL &= "   UPPER('SAMACCOUNTNAME'), "
            SQL &= "   UPPER('SAMACCOUNTTYPE'), "
            SQL &= "   UPPER('SERVICEPRINCIPALNAME'), "
            SQL &= "   UPPER('SHOWINADVANCEDVIEWONLY'), "
            SQL &= "   UPPER('SIDHISTORY'), "
            SQL &= "   UPPER('THUMBNAILPHOTO'), "
            SQL &= "   UPPER('UAC_02_ACCOUNTDISABLE'), "
            SQL &= "   UPPER('UAC_04_HOMEDIR_REQUIRED'), "
            SQL &= "   UPPER('UAC_05_LOCKOUT'), "
            SQL &= "   UPPER('UAC_06_PASSWD_NOTREQD'), "
            SQL &= "   UPPER('UAC_07_PASSWD_CANT_CHANGE'), "
            SQL &= "   UPPER('UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED'), "
            SQL &= "   UPPER('UAC_10_NORMAL_ACCOUNT'), "
            SQL &= "   UPPER('UAC_12_INTERDOMAIN_TRUST_ACCOUNT'), "
            SQL &= "   UPPER('UAC_13_WORKSTATION_TRUST_ACCOUNT'), "
            SQL &= "   UPPER('UAC_14_SERVER_TRUST_ACCOUNT'), "
            SQL &= "   UPPER('UAC_17_DONT_EXPIRE_PASSWORD'), "
            SQL &= "   UPPER('UAC_18_MNS_LOGON_ACCOUNT'), "
            SQL &= "   UPPER('UAC_19_SMARTCARD_REQUIRED'), "
            SQL &= "   UPPER('UAC_20_TRUSTED_FOR_DELEGATION'), "
            SQL &= "   UPPER('UAC_21_NOT_DELEGATED'), "
            SQL &= "   UPPER('UAC_22_USE_DES_KEY_ONLY'), "
            SQL &= "   UPPER('UAC_23_DONT_REQ_PREAUTH'), "
            SQL &= "   UPPER('UAC_24_PASSWORD_EXPIRED'), "
            SQL &= "   UPPER('UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION'), "
            SQL &= "   UPPER('UAC_26_NO_AUTH_DATA_REQUIRED'), "
            SQL &= "   UPPER('UAC_27_PARTIAL_SECRETS_ACCOUNT'), "
            SQL &= "   UPPER('USERACCOUNTCONTROL'), "
            SQL &= "   UPPER('USERCANCHANGEPASSWORD'), "
            SQL &= "   UPPER('USERCERTIFICATE'), "
            SQL &= "   UPPER('USERPARAMETERS'), "
            SQL &= "   UPPER('USERPRINCIPALNAME'), "
            SQL &= "   UPPER('WHENCHANGED'), "
            SQL &= "   UPPER('WHENCREATED'), "
            SQL &= "   UPPER('WWWHOMEPAGE'), "
            SQL &= "   UPPER('MSNPALLOWDIALIN'), "
            SQL &= "   UPPER('OBJECTCATEGORY'), "
            SQL &= "   UPPER('OBJECTCLASS'))) "
            ' Groups by GUID, not by object id. IDAdObject and the name used in ORDER BY are bare
            ' columns here, which SQLite takes from one row of each group.
            SQL &= "GROUP BY O.ObjectGUID "
            ' UPPER makes the sort ignore case, so 'adam' comes before 'Bob'.
            SQL &= "ORDER BY UPPER(O.Name);"

            ' The command and the reader are both disposed when the loop ends or throws; the
            ' shared connection stays open for other callers.
            Using cmdValidate As New SqliteCommand(SQL, sqlDBConnection), readerObjects As SqliteDataReader = cmdValidate.ExecuteReader()

                ' Each Read moves to the pivoted row of the next user in name order.
                Do While readerObjects.Read()
                    ' Plain text columns are copied by ordinal, and GetString throws if a column
                    ' is NULL. LOGONCOUNT is rounded from the double that SUM produces. Ordinals
                    ' 3, 4, 7, 8, 37, 59 to 62 and 67 are left out here and set after the
                    ' initializer.
                    Dim objUsersAttributes As New ClassUserAttributes With {
                        .IDAdObject = readerObjects.GetInt32(0),
                        .ObjectGUID = readerObjects.GetString(1),
                        .ACCOUNTEXPIRES = readerObjects.GetString(2),
                        .ALTRECIPIENT = readerObjects.GetString(5),
                        .ALTRECIPIENTBL = readerObjects.GetString(6),
                        .CN = readerObjects.GetString(9),
                        .DESCRIPTION = readerObjects.GetString(10),
                        .DISPLAYNAME = readerObjects.GetString(11),
                        .DISTINGUISHEDNAME = readerObjects.GetString(12),
                        .HOMEMDB = readerObjects.GetString(13),
                        .ISCRITICALSYSTEMOBJECT = readerObjects.GetString(14),
                        .LASTLOGON = readerObjects.GetString(15),
                        .LASTLOGONTIMESTAMP = readerObjects.GetString(16),
                        .LOCKOUTTIME = readerObjects.GetString(17),
                        .LOGONCOUNT = Convert.ToInt32(readerObjects.GetDouble(18)),
                        .LOGONHOURS = readerObjects.GetString(19),
                        .MAIL = readerObjects.GetString(20),
                        .MAILNICKNAME = readerObjects.GetString(21),
                        .MANAGEDOBJECTS = SplitStringValues(readerObjects.GetString(22)),
                        .NAME = readerObjects.GetString(23),
                        .OBJECTSID = readerObjects.GetString(24),
                        .PASSWORDEXPIRATIONDATE = readerObjects.GetString(25),
                        .PATH = readerObjects.GetString(26),
                        .PRIMARYGROUPID = readerObjects.GetString(27),
                        .PROTOCOLSETTINGS = readerObjects.GetString(28),
                        .PUBLICDELEGATES = readerObjects.GetString(29),
                        .PUBLICDELEGATESBL = readerObjects.GetString(30),
                        .PWDLASTSET = readerObjects.GetString(31),
                        .SAMACCOUNTNAME = readerObjects.GetString(32),
                        .SAMACCOUNTTYPE = readerObjects.GetString(33),
                        .SERVICEPRINCIPALNAME = readerObjects.GetString(34),
                        .SHOWINADVANCEDVIEWONLY = readerObjects.GetString(35),
                        .SIDHISTORY = readerObjects.GetString(36),
                        .UAC_02_ACCOUNTDISABLE = Convert.ToInt32(readerObjects.GetString(38)),
                        .UAC_04_HOMEDIR_REQUIRED = Convert.ToInt32(readerObjects.GetString(39)),
                        .UAC_05_LOCKOUT = Convert.ToInt32(readerObjects.GetString(40)),
                        .UAC_06_PASSWD_NOTREQD = Convert.ToInt32(readerObjects.GetString(41)),
                        .UAC_07_PASSWD_CANT_CHANGE = Convert.ToInt32(readerObjects.GetString(42)),
                        .UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED = Convert.ToInt32(readerObjects.GetString(43)),
                        .UAC_10_NORMAL_ACCOUNT = Convert.ToInt32(readerObjects.GetString(44)),
                        .UAC_12_INTERDOMAIN_TRUST_ACCOUNT = Convert.ToInt32(readerObjects.GetString(45)),
                        .UAC_13_WORKSTATION_TRUST_ACCOUNT = Convert.ToInt32(readerObjects.GetString(46)),
                        .UAC_14_SERVER_TRUST_ACCOUNT = Convert.ToInt32(readerObjects.GetString(47)),
                        .UAC_17_DONT_EXPIRE_PASSWORD = Convert.ToInt32(readerObjects.GetString(48)),
                        .UAC_18_MNS_LOGON_ACCOUNT = Convert.ToInt32(readerObjects.GetString(49)),
                        .UAC_19_SMARTCARD_REQUIRED = Convert.ToInt32(readerObjects.GetString(50)),
                        .UAC_20_TRUSTED_FOR_DELEGATION = Convert.ToInt32(readerObjects.GetString(51)),
                        .UAC_21_NOT_DELEGATED = Convert.ToInt32(readerObjects.GetString(52)),
                        .UAC_22_USE_DES_KEY_ONLY = Convert.ToInt32(readerObjects.GetString(53)),
                        .UAC_23_DONT_REQ_PREAUTH = Convert.ToInt32(readerObjects.GetString(54)),
                        .UAC_24_PASSWORD_EXPIRED = Convert.ToInt32(readerObjects.GetString(55)),
                        .UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION = Convert.ToInt32(readerObjects.GetString(56)),
                        .UAC_26_NO_AUTH_DATA_REQUIRED = Convert.ToInt32(readerObjects.GetString(57)),
                        .UAC_27_PARTIAL_SECRETS_ACCOUNT = Convert.ToInt32(readerObjects.GetString(58)),
                        .USERPRINCIPALNAME = readerObjects.GetString(63),
                        .WHENCHANGED = readerObjects.GetString(64),
                        .WHENCREATED = readerObjects.GetString(65),
                        .WWWHOMEPAGE = readerObjects.GetString(66),
                        .OBJECTCATEGORY = readerObjects.GetString(68),
                        .OBJECTCLASS = readerObjects.GetString(69)
                    }
                    ' TRUE in any case (the inventory stores True or False), after trimming, gives
                    ' True. '' or anything else gives False.
                    If readerObjects.GetString(3).Trim().ToUpper = "TRUE" Then
                        objUsersAttributes.ACCOUNTLOCKED = True
                    Else
                        objUsersAttributes.ACCOUNTLOCKED = False
                    End If
                    ' Only exactly "1" after trimming counts. A blank value or any other text,
                    ' such as "2", gives 0.
                    If readerObjects.GetString(4).Trim() = "1" Then
                        objUsersAttributes.ADMINCOUNT = 1
                    Else
                        objUsersAttributes.ADMINCOUNT = 0
                    End If
                    ' A blank bad-password time becomes the text "0", so the record never holds an
                    ' empty string here.
                    Dim BadPasswordTime As String = readerObjects.GetString(7)
                    If BadPasswordTime.Trim.Length > 0 Then
                        objUsersAttributes.BADPASSWORDTIME = BadPasswordTime
                    Else
                        objUsersAttributes.BADPASSWORDTIME = "0"
                    End If
                    ' Ordinal 8 comes from SUM, which is why it is read with GetDouble;
                    ' Convert.ToInt32 then rounds to the nearest integer.
                    Dim BadPasswordCount As Integer = Convert.ToInt32(readerObjects.GetDouble(8))
                    objUsersAttributes.BADPWDCOUNT = BadPasswordCount
                    ' Presence test: any non-blank photo value gives True.
                    If readerObjects.GetString(37).Trim.Length > 0 Then
                        objUsersAttributes.THUMBNAILPHOTO = True
                    Else
                        objUsersAttributes.THUMBNAILPHOTO = False
                    End If
                    ' A blank value, or the literal text NULL, gives 0. Otherwise the text must
                    ' parse as an integer or Convert.ToInt32 throws; for example, "512" gives 512.
                    ' VB's And evaluates both sides, but neither side can fail on a string.
                    Dim strUAC As String = readerObjects.GetString(59)
                    If strUAC.Trim.Length > 0 And strUAC <> "NULL" Then
                        objUsersAttributes.USERACCOUNTCONTROL = Convert.ToInt32(strUAC)
                    Else
                        objUsersAttributes.USERACCOUNTCONTROL = 0
                    End If

                    ' The default is the reverse of ACCOUNTLOCKED: only FALSE gives False, so a
                    ' blank or missing value means the user can change the password.
                    If readerObjects.GetString(60).Trim.ToUpper = "FALSE" Then
                        objUsersAttributes.USERCANCHANGEPASSWORD = False
                    Else
                        objUsersAttributes.USERCANCHANGEPASSWORD = True
                    End If
                    ' Presence test: any non-blank certificate value gives True.
                    If readerObjects.GetString(61).Trim.Length > 0 Then
                        objUsersAttributes.USERCERTIFICATE = True
                    Else
                        objUsersAttributes.USERCERTIFICATE = False
                    End If
                    ' Presence test: any non-blank parameters value gives True.
                    If readerObjects.GetString(62).Trim.Length > 0 Then
                        objUsersAttributes.USERPARAMETERS = True
                    Else
                        objUsersAttributes.USERPARAMETERS = False
                    End If

                    ' Only TRUE, in any case after trimming, grants dial-in; a blank value gives
                    ' False.
                    If readerObjects.GetString(67).Trim.ToUpper = "TRUE" Then
                        objUsersAttributes.MSNPALLOWDIALIN = True
                    Else
                        objUsersAttributes.MSNPALLOWDIALIN = False
                    End If
                    ' Records are added in query order, so the list keeps the case-insensitive
                    ' sort by name.
                    lstUserAttributes.Add(objUsersAttributes)
                Loop
            End Using

        Catch ex As Exception
            ' Errors are logged and passed on, so a partial list is never counted as complete.
            Call InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
            Throw
        End Try
        ' Reached only after the reader has been read to the end. An empty list means the
        ' inventory has no user objects carrying any of the listed attributes.
        Return lstUserAttributes
    End Function
End Module
