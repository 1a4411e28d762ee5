' Loads the user objects of one inventory from the SQLite database and turns each into a
' ClassUserAttributes record. The database keeps attributes as name/value rows, so a single SQL
' statement pivots them into one row per object GUID, with one fixed column per attribute. The
' reader loop then copies those columns into typed properties by position, turning text flags into
' Booleans, counts into integers and blank values into defaults. The method expects
' sqlDBConnection to be open already and PublicVariables.lngIDInventory to hold the inventory to
' read.
Imports Microsoft.Data.Sqlite

Partial Public Class FrmUsersTestResults
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one ClassUserAttributes per distinct ObjectGUID, sorted case-insensitively by object
    ''' name. If no user matches, the list is empty. On any error it logs and rethrows, so callers
    ''' never get a partial list.
    ''' </summary>
    Private Function GetUserAttributes() As List(Of ClassUserAttributes)
        ' Filled row by row inside the reader loop and returned only if the whole read finishes
        ' without an exception.
        Dim TmpList As New List(Of ClassUserAttributes)
        Try
            ' The statement is built by concatenation, so each fragment ends in a space to keep
            ' the words apart. Columns 0 and 1 are the object id and GUID, and every later
            ' column's position is the ordinal the reader uses below.
            Dim strSQL As String = ""
            strSQL += "SELECT O.IDAdObject AS IDAdObject, O.ObjectGUID as ObjectGUID "
            ' Pivot pattern used by every column that follows. For each joined attribute row, IIF
            ' yields the value when the row's name matches and '' otherwise, and MAX keeps the
            ' greatest per group. For example, an object with rows CN=Smith and MAIL=x gives CN
            ' 'Smith' and MAIL 'x', and '' for every attribute it lacks.
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('ACCOUNTEXPIRES'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ACCOUNTEXPIRES "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('ACCOUNTLOCKED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ACCOUNTLOCKED "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('ADMINCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ADMINCOUNT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('ALTRECIPIENT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ALTRECIPIENT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('ALTRECIPIENTBL'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ALTRECIPIENTBL "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('BADPASSWORDTIME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS BADPASSWORDTIME "
            ' SUM instead of MAX, so matching values across the group's rows are added. For
            ' example, one GUID stored under two domain controllers with 3 and 2 gives 5. Because
            ' the '' inputs are text, SQLite's SUM returns a floating-point result, which is why
            ' the reader uses GetDouble for this column.
            strSQL += ", SUM(IIF(UPPER(AN.name)=UPPER('BADPWDCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS BADPWDCOUNT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('CN'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS CN "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('DESCRIPTION'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS DESCRIPTION "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('DISPLAYNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS DISPLAYNAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('DISTINGUISHEDNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS DISTINGUISHEDNAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('HOMEMDB'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS HOMEMDB "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('ISCRITICALSYSTEMOBJECT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS ISCRITICALSYSTEMOBJECT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('LASTLOGON'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LASTLOGON "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('LASTLOGONTIMESTAMP'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LASTLOGONTIMESTAMP "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('LOCKOUTTIME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LOCKOUTTIME "
            ' Same SUM treatment as BADPWDCOUNT. Values of 10 and 4 for the same GUID give 14.0,
            ' which the reader turns into 14 with Convert.ToInt32.
            strSQL += ", SUM(IIF(UPPER(AN.name)=UPPER('LOGONCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LOGONCOUNT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('LOGONHOURS'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS LOGONHOURS "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MAIL'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MAIL "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MAILNICKNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MAILNICKNAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('MANAGEDOBJECTS'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MANAGEDOBJECTS "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('NAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS NAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('OBJECTSID'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS OBJECTSID "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('PASSWORDEXPIRATIONDATE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PASSWORDEXPIRATIONDATE "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('PATH'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PATH "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('PRIMARYGROUPID'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PRIMARYGROUPID "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('PROTOCOLSETTINGS'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PROTOCOLSETTINGS "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('PUBLICDELEGATES'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PUBLICDELEGATES "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('PUBLICDELEGATESBL'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PUBLICDELEGATESBL "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('PWDLASTSET'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS PWDLASTSET "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('SAMACCOUNTNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS SAMACCOUNTNAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('SAMACCOUNTTYPE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS SAMACCOUNTTYPE "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('SERVICEPRINCIPALNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS SERVICEPRINCIPALNAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('SHOWINADVANCEDVIEWONLY'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS SHOWINADVANCEDVIEWONLY "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('SIDHISTORY'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS SIDHISTORY "
            ' Only whether this column is blank matters later; the stored photo text itself is
            ' never copied into the record.
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('THUMBNAILPHOTO'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS THUMBNAILPHOTO "
            ' The UAC_ columns are read below with Convert.ToInt32 on the text, so every user must
            ' carry each of these attributes as integer text. An empty value throws
            ' FormatException and ends the whole load through the Catch.
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_02_ACCOUNTDISABLE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_02_ACCOUNTDISABLE "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_04_HOMEDIR_REQUIRED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_04_HOMEDIR_REQUIRED "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_05_LOCKOUT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_05_LOCKOUT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_06_PASSWD_NOTREQD'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_06_PASSWD_NOTREQD "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_07_PASSWD_CANT_CHANGE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_07_PASSWD_CANT_CHANGE "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_10_NORMAL_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_10_NORMAL_ACCOUNT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_12_INTERDOMAIN_TRUST_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_12_INTERDOMAIN_TRUST_ACCOUNT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_13_WORKSTATION_TRUST_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_13_WORKSTATION_TRUST_ACCOUNT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_14_SERVER_TRUST_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_14_SERVER_TRUST_ACCOUNT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_17_DONT_EXPIRE_PASSWORD'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_17_DONT_EXPIRE_PASSWORD "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_18_MNS_LOGON_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_18_MNS_LOGON_ACCOUNT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_19_SMARTCARD_REQUIRED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_19_SMARTCARD_REQUIRED "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_20_TRUSTED_FOR_DELEGATION'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_20_TRUSTED_FOR_DELEGATION "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_21_NOT_DELEGATED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_21_NOT_DELEGATED "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_22_USE_DES_KEY_ONLY'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_22_USE_DES_KEY_ONLY "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_23_DONT_REQ_PREAUTH'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_23_DONT_REQ_PREAUTH "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_24_PASSWORD_EXPIRED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_24_PASSWORD_EXPIRED "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_26_NO_AUTH_DATA_REQUIRED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_26_NO_AUTH_DATA_REQUIRED "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('UAC_27_PARTIAL_SECRETS_ACCOUNT'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS UAC_27_PARTIAL_SECRETS_ACCOUNT "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('USERACCOUNTCONTROL'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS USERACCOUNTCONTROL "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('USERCANCHANGEPASSWORD'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS USERCANCHANGEPASSWORD "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('USERCERTIFICATE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS USERCERTIFICATE "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('USERPARAMETERS'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS USERPARAMETERS "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('USERPRINCIPALNAME'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS USERPRINCIPALNAME "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('WHENCHANGED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS WHENCHANGED "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('WHENCREATED'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS WHENCREATED "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('WWWHOMEPAGE'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS WWWHOMEPAGE "
            ' UPPER is applied to both sides, so the mixed-case literal here still matches names
            ' stored in any case.
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('msNPAllowDialin'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS MSNPALLOWDIALIN "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('objectCategory'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS OBJECTCATEGORY "
            strSQL += ", MAX(IIF(UPPER(AN.name)=UPPER('OBJECTCLASS'),(SELECT VALUE FROM AttributeValue WHERE A.IDValue=AttributeValue.IDValue),'')) AS OBJECTCLASS "
            ' Inner joins walk from the inventory through forest, domain and domain controller
            ' down to each object and its attribute name/value rows. An object with no attribute
            ' row that passes the filters produces no group and so never appears in the list.
            strSQL += "FROM Inventory I "
            strSQL += vbTab & "INNER JOIN Forest F ON (I.IDInventory = F.IDInventory) "
            strSQL += vbTab & "INNER JOIN Domain D ON (F.IDForest = D.IDForest) "
            strSQL += vbTab & "INNER JOIN DomainController DC ON (D.IDDomain = DC.IDDomain) "
            strSQL += vbTab & "INNER JOIN ADObject O ON (DC.IDDomainController = O.IDDomainController) "
            strSQL += vbTab & "INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) "
            strSQL += vbTab & "INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) "
            strSQL += vbTab & "INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) "
            strSQL += vbTab & "INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) "
            ' Limits the read to the inventory whose id is in PublicVariables.lngIDInventory at
            ' call time. The numeric value is written into the SQL text.
            strSQL += "WHERE I.IDInventory  = " & PublicVariables.lngIDInventory.ToString & " "
            ' Keeps only objects whose schema class is USER, compared without regard to case.
            strSQL += vbTab & "AND UPPER(SC.SchemaClassName) = UPPER('USER') "
            ' Restricts the joined rows to the attributes that are pivoted. A column added to the
            ' SELECT but not to this list would always come out as '', because its rows are
            ' filtered away before grouping.
            strSQL += "   AND (UPPER(AN.Name) IN ( "

            strSQL += "   UPPER('ACCOUNTEXPIRES'), "
            strSQL += "   UPPER('ACCOUNTLOCKED'), "
            strSQL += "   UPPER('ADMINCOUNT'), "
            strSQL += "   UPPER('ALTRECIPIENT'), "
            strSQL += "   UPPER('ALTRECIPIENTBL'), "
            strSQL += "   UPPER('BADPASSWORDTIME'), "
            strSQL += "   UPPER('BADPWDCOUNT'), "
            strSQL += "   UPPER('CN'), "
            strSQL += "   UPPER('DESCRIPTION'), "
            strSQL += "   UPPER('DISPLAYNAME'), "
            strSQL += "   UPPER('DISTINGUISHEDNAME'), "
            strSQL += "   UPPER('HOMEMDB'), "
            strSQL += "   UPPER('ISCRITICALSYSTEMOBJECT'), "
            strSQL += "   UPPER('LASTLOGON'), "
            strSQL += "   UPPER('LASTLOGONTIMESTAMP'), "
            strSQL += "   UPPER('LOCKOUTTIME'), "
            strSQL += "   UPPER('LOGONCOUNT'), "
            strSQL += "   UPPER('LOGONHOURS'), "
            strSQL += "   UPPER('MAIL'), "
            strSQL += "   UPPER('MAILNICKNAME'), "
            strSQL += "   UPPER('MANAGEDOBJECTS'), "
            strSQL += "   UPPER('NAME'), "
            strSQL += "   UPPER('OBJECTSID'), "
            strSQL += "   UPPER('PASSWORDEXPIRATIONDATE'), "
            strSQL += "   UPPER('PATH'), "
            strSQL += "   UPPER('PRIMARYGROUPID'), "
            strSQL += "   UPPER('PROTOCOLSETTINGS'), "
            strSQL += "   UPPER('PUBLICDELEGATES'), "
            strSQL += "   UPPER('PUBLICDELEGATESBL'), "
            strSQL += "   UPPER('PWDLASTSET'), "
            strSQL += "   UPPER('SAMACCOUNTNAME'), "
            strSQL += "   UPPER('SAMACCOUNTTYPE'), "
            strSQL += "   UPPER('SERVICEPRINCIPALNAME'), "
            strSQL += "   UPPER('SHOWINADVANCEDVIEWONLY'), "
            strSQL += "   UPPER('SIDHISTORY'), "
            strSQL += "   UPPER('THUMBNAILPHOTO'), "
            strSQL += "   UPPER('UAC_02_ACCOUNTDISABLE'), "
            strSQL += "   UPPER('UAC_04_HOMEDIR_REQUIRED'), "
            strSQL += "   UPPER('UAC_05_LOCKOUT'), "
            strSQL += "   UPPER('UAC_06_PASSWD_NOTREQD'), "
            strSQL += "   UPPER('UAC_07_PASSWD_CANT_CHANGE'), "
            strSQL += "   UPPER('UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED'), "
            strSQL += "   UPPER('UAC_10_NORMAL_ACCOUNT'), "
            strSQL += "   UPPER('UAC_12_INTERDOMAIN_TRUST_ACCOUNT'), "
            strSQL += "   UPPER('UAC_13_WORKSTATION_TRUST_ACCOUNT'), "
            strSQL += "   UPPER('UAC_14_SERVER_TRUST_ACCOUNT'), "
            strSQL += "   UPPER('UAC_17_DONT_EXPIRE_PASSWORD'), "
            strSQL += "   UPPER('UAC_18_MNS_LOGON_ACCOUNT'), "
            strSQL += "   UPPER('UAC_19_SMARTCARD_REQUIRED'), "
            strSQL += "   UPPER('UAC_20_TRUSTED_FOR_DELEGATION'), "
            strSQL += "   UPPER('UAC_21_NOT_DELEGATED'), "
            strSQL += "   UPPER('UAC_22_USE_DES_KEY_ONLY'), "
            strSQL += "   UPPER('UAC_23_DONT_REQ_PREAUTH'), "
            strSQL += "   UPPER('UAC_24_PASSWORD_EXPIRED'), "
            strSQL += "   UPPER('UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION'), "
            strSQL += "   UPPER('UAC_26_NO_AUTH_DATA_REQUIRED'), "
            strSQL += "   UPPER('UAC_27_PARTIAL_SECRETS_ACCOUNT'), "
            strSQL += "   UPPER('USERACCOUNTCONTROL'), "
            strSQL += "   UPPER('USERCANCHANGEPASSWORD'), "
            strSQL += "   UPPER('USERCERTIFICATE'), "
            strSQL += "   UPPER('USERPARAMETERS'), "
            strSQL += "   UPPER('USERPRINCIPALNAME'), "
            strSQL += "   UPPER('WHENCHANGED'), "
            strSQL += "   UPPER('WHENCREATED'), "
            strSQL += "   UPPER('WWWHOMEPAGE'), "
            strSQL += "   UPPER('MSNPALLOWDIALIN'), "
            strSQL += "   UPPER('OBJECTCATEGORY'), "
            strSQL += "   UPPER('OBJECTCLASS'))) "
            ' Rows are grouped by GUID, not by IDAdObject, so copies of one object held under
            ' several domain controllers collapse into one record. IDAdObject, which is not
            ' aggregated, then comes from one of those copies.
            strSQL += "GROUP BY O.ObjectGUID "
            ' Sorting on UPPER(O.Name) gives a case-insensitive order, and TmpList keeps that
            ' order because items are appended as they are read.
            strSQL += "ORDER BY UPPER(O.Name);"

            ' Using disposes both the reader and the command when the loop ends or throws. The
            ' connection itself is neither opened nor closed here.
            Using command As New SqliteCommand(strSQL, sqlDBConnection), reader As SqliteDataReader = command.ExecuteReader()

                ' Each Read advances to one pivoted user row. Every column holds at least '',
                ' because non-matching attribute rows feed '' into MAX.
                While reader.Read
                    ' Ordinals must match the SELECT positions exactly: inserting or removing a
                    ' column there shifts every later index here. Ordinals 3, 4, 7, 8, 37, 59 to
                    ' 62 and 67 are left out of this initializer and are converted separately
                    ' below.
                    Dim objItem As New ClassUserAttributes With {
                        .IDAdObject = reader.GetInt32(0),
                        .ObjectGUID = reader.GetString(1),
                        .ACCOUNTEXPIRES = reader.GetString(2),
                        .ALTRECIPIENT = reader.GetString(5),
                        .ALTRECIPIENTBL = reader.GetString(6),
                        .CN = reader.GetString(9),
                        .DESCRIPTION = reader.GetString(10),
                        .DISPLAYNAME = reader.GetString(11),
                        .DISTINGUISHEDNAME = reader.GetString(12),
                        .HOMEMDB = reader.GetString(13),
                        .ISCRITICALSYSTEMOBJECT = reader.GetString(14),
                        .LASTLOGON = reader.GetString(15),
                        .LASTLOGONTIMESTAMP = reader.GetString(16),
                        .LOCKOUTTIME = reader.GetString(17),
                        .LOGONCOUNT = Convert.ToInt32(reader.GetDouble(18)),
                        .LOGONHOURS = reader.GetString(19),
                        .MAIL = reader.GetString(20),
                        .MAILNICKNAME = reader.GetString(21),
                        .MANAGEDOBJECTS = reader.GetString(22),
                        .NAME = reader.GetString(23),
                        .OBJECTSID = reader.GetString(24),
                        .PASSWORDEXPIRATIONDATE = reader.GetString(25),
                        .PATH = reader.GetString(26),
                        .PRIMARYGROUPID = reader.GetString(27),
                        .PROTOCOLSETTINGS = reader.GetString(28),
                        .PUBLICDELEGATES = reader.GetString(29),
                        .PUBLICDELEGATESBL = reader.GetString(30),
                        .PWDLASTSET = reader.GetString(31),
                        .SAMACCOUNTNAME = reader.GetString(32),
                        .SAMACCOUNTTYPE = reader.GetString(33),
                        .SERVICEPRINCIPALNAME = reader.GetString(34),
                        .SHOWINADVANCEDVIEWONLY = reader.GetString(35),
                        .SIDHISTORY = reader.GetString(36),
                        .UAC_02_ACCOUNTDISABLE = Convert.ToInt32(reader.GetString(38)),
                        .UAC_04_HOMEDIR_REQUIRED = Convert.ToInt32(reader.GetString(39)),
                        .UAC_05_LOCKOUT = Convert.ToInt32(reader.GetString(40)),
                        .UAC_06_PASSWD_NOTREQD = Convert.ToInt32(reader.GetString(41)),
                        .UAC_07_PASSWD_CANT_CHANGE = Convert.ToInt32(reader.GetString(42)),
                        .UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED = Convert.ToInt32(reader.GetString(43)),
                        .UAC_10_NORMAL_ACCOUNT = Convert.ToInt32(reader.GetString(44)),
                        .UAC_12_INTERDOMAIN_TRUST_ACCOUNT = Convert.ToInt32(reader.GetString(45)),
                        .UAC_13_WORKSTATION_TRUST_ACCOUNT = Convert.ToInt32(reader.GetString(46)),
                        .UAC_14_SERVER_TRUST_ACCOUNT = Convert.ToInt32(reader.GetString(47)),
                        .UAC_17_DONT_EXPIRE_PASSWORD = Convert.ToInt32(reader.GetString(48)),
                        .UAC_18_MNS_LOGON_ACCOUNT = Convert.ToInt32(reader.GetString(49)),
                        .UAC_19_SMARTCARD_REQUIRED = Convert.ToInt32(reader.GetString(50)),
                        .UAC_20_TRUSTED_FOR_DELEGATION = Convert.ToInt32(reader.GetString(51)),
                        .UAC_21_NOT_DELEGATED = Convert.ToInt32(reader.GetString(52)),
                        .UAC_22_USE_DES_KEY_ONLY = Convert.ToInt32(reader.GetString(53)),
                        .UAC_23_DONT_REQ_PREAUTH = Convert.ToInt32(reader.GetString(54)),
                        .UAC_24_PASSWORD_EXPIRED = Convert.ToInt32(reader.GetString(55)),
                        .UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION = Convert.ToInt32(reader.GetString(56)),
                        .UAC_26_NO_AUTH_DATA_REQUIRED = Convert.ToInt32(reader.GetString(57)),
                        .UAC_27_PARTIAL_SECRETS_ACCOUNT = Convert.ToInt32(reader.GetString(58)),
                        .USERPRINCIPALNAME = reader.GetString(63),
                        .WHENCHANGED = reader.GetString(64),
                        .WHENCREATED = reader.GetString(65),
                        .WWWHOMEPAGE = reader.GetString(66),
                        .OBJECTCATEGORY = reader.GetString(68),
                        .OBJECTCLASS = reader.GetString(69)
                    }

                    ' Only TRUE, in any case (the inventory stores True or False), after trimming, sets
                    ' the flag. Any other text, including an empty value, gives False.
                    Dim strAccountLocked As String = reader.GetString(3).Trim
                    ' The value is already trimmed, so " true " counts as TRUE.
                    If strAccountLocked.ToUpper = "TRUE" Then
                        objItem.ACCOUNTLOCKED = True
                    Else
                        objItem.ACCOUNTLOCKED = False
                    End If

                    ' Only the exact text 1 after trimming sets ADMINCOUNT to 1. A blank value, or
                    ' any other number such as 2, gives 0.
                    Dim strADMINCOUNT As String = reader.GetString(4).Trim

                    If strADMINCOUNT = "1" Then
                        objItem.ADMINCOUNT = 1
                    Else
                        objItem.ADMINCOUNT = 0
                    End If

                    'BADPASSWORDTIME
                    Dim dtBADPASSWORDDATETIME As String = reader.GetString(7)
                    ' A value that is not blank is stored untrimmed. An empty or whitespace-only
                    ' value becomes the text "0", so the property never ends up blank.
                    If dtBADPASSWORDDATETIME.Trim.Length > 0 Then
                        objItem.BADPASSWORDTIME = dtBADPASSWORDDATETIME
                    Else
                        objItem.BADPASSWORDTIME = "0"
                    End If

                    'bADPwdCount
                    Dim numBadPWD As Integer = Convert.ToInt32(reader.GetDouble(8))
                    ' SUM returned a double; Convert.ToInt32 rounds it to the nearest integer.
                    ' When the user has no BADPWDCOUNT row, SQLite sums only '' values, which
                    ' count as 0, so the result is 0.
                    objItem.BADPWDCOUNT = numBadPWD

                    'PhotoThumbnail
                    Dim strPhoto As String = reader.GetString(37)
                    ' THUMBNAILPHOTO only records whether a photo value exists. Whitespace alone
                    ' counts as no photo.
                    If strPhoto.Trim.Length > 0 Then
                        objItem.THUMBNAILPHOTO = True
                    Else
                        objItem.THUMBNAILPHOTO = False
                    End If

                    'USERACCOUNTCONTROL
                    Dim numUSERACCOUNTCONTROL As String = reader.GetString(59)
                    ' Both a blank value and the literal text NULL map to 0. Any other text must
                    ' be integer text, so "512" gives 512, while non-numeric text throws and
                    ' aborts the load.
                    If numUSERACCOUNTCONTROL.Trim.Length > 0 And numUSERACCOUNTCONTROL <> "NULL" Then
                        objItem.USERACCOUNTCONTROL = Convert.ToInt32(numUSERACCOUNTCONTROL)
                    Else
                        objItem.USERACCOUNTCONTROL = 0
                    End If

                    'USERCANCHANGEPASSWORD
                    Dim strUSERCANCHANGEPASSWORD As String = reader.GetString(60)
                    ' The default here is the reverse of the other flags: only FALSE, in any case
                    ' and after trimming, clears it. A blank or missing value leaves
                    ' USERCANCHANGEPASSWORD True.
                    If strUSERCANCHANGEPASSWORD.Trim.ToUpper = "FALSE" Then
                        objItem.USERCANCHANGEPASSWORD = False
                    Else
                        objItem.USERCANCHANGEPASSWORD = True
                    End If

                    'USERCERTIFICATE
                    Dim strUSERCERTIFICATE As String = reader.GetString(61)
                    ' Presence flag only. Any non-blank certificate text sets True, and the value
                    ' itself is not kept.
                    If strUSERCERTIFICATE.Trim.Length > 0 Then
                        objItem.USERCERTIFICATE = True
                    Else
                        objItem.USERCERTIFICATE = False
                    End If

                    'USERPARAMETERS
                    Dim strUSERPARAMETERS As String = reader.GetString(62)
                    ' Presence flag only, as with USERCERTIFICATE. Blank or whitespace gives
                    ' False.
                    If strUSERPARAMETERS.Trim.Length > 0 Then
                        objItem.USERPARAMETERS = True
                    Else
                        objItem.USERPARAMETERS = False
                    End If

                    Dim strMSNPALLOWDIALIN As String = reader.GetString(67)
                    ' Only TRUE, in any case and after trimming, allows dial-in. Blank or any
                    ' other text gives False.
                    If strMSNPALLOWDIALIN.Trim.ToUpper = "TRUE" Then
                        objItem.MSNPALLOWDIALIN = True
                    Else
                        objItem.MSNPALLOWDIALIN = False
                    End If

                    ' The record is added only after every conversion above succeeds, so an
                    ' exception on any row leaves no half-built item in the list.
                    TmpList.Add(objItem)
                End While
            End Using

        Catch ex As Exception
            ' Errors are logged and passed on, so a partial list is never shown as complete.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
            ' A bare Throw rethrows the same exception with its original stack trace after
            ' InsertErrorLog has recorded it under this method's name.
            Throw
        End Try

        ' Reached only when the whole read succeeded. The list is empty, not Nothing, when the
        ' query returns no rows.
        Return TmpList

    End Function

End Class
