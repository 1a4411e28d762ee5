' Builds part of the SQLite schema for directory objects and their attributes. Each routine
' queries sqlite_master for its table and, only if the table is absent, creates it and its indexes
' on the shared sqlDBConnection. ADObject rows point at SchemaClass and DomainController rows, and
' ADObjectAttribute rows link an ADObject to an AttributeName id and an AttributeValue id, so an
' object's attributes are stored as pairs of ids. SQLite accepts foreign keys that name tables not
' yet created, so the routines can run in any order, but when foreign key enforcement is on,
' inserts need the parent rows to exist. Exceptions go to InsertErrorLog with the routine's name
' and are not raised to the caller.
Imports System.IO
Imports Microsoft.Data.Sqlite
Partial Module CreateTables
#Region "CREATE TABLES PART 2"

    ''' <summary>
    ''' Creates SchemaClass, the table of class names and descriptions that ADObject.IDSchemaClass
    ''' refers to; if the table already exists, nothing is changed.
    ''' </summary>
    Public Sub CreateTSchemaClass()
        '
        'THIS PROCEDURE CREATE THE TABLE SchemaClass
        '
        Dim sSQL As String
        Dim dtrReader As SqliteDataReader
        Dim blnExist As Boolean = False
        Try
            ' sqlite_master lists the database's tables, indexes and views, so this filter returns
            ' one row if SchemaClass exists and none if it does not; on a fresh database blnExist
            ' stays False and the table is built.
            Using cmdExist As New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='SchemaClass';", sqlDBConnection)
                dtrReader = cmdExist.ExecuteReader
                ' The Using blocks close the reader and the command before the CREATE statements
                ' below run on the same connection.
                Using dtrReader
                    While dtrReader.Read
                        If dtrReader.GetString(0) = "SchemaClass" Then
                            blnExist = True
                        End If
                    End While
                End Using
            End Using

            If blnExist = False Then
                '
                'Table Create
                '
                sSQL = "CREATE TABLE IF NOT EXISTS SchemaClass("
                ' AUTOINCREMENT makes SQLite record the highest id used in sqlite_sequence, so the
                ' ids of deleted rows are not issued again.
                sSQL += "IDSchemaClass    INTEGER NOT NULL CONSTRAINT PK_SchemaClass PRIMARY KEY AUTOINCREMENT,"
                sSQL += "SchemaClassName  TEXT,"
                sSQL += "ClassDescription TEXT);"
                ' The name index that follows is built on UPPER(SchemaClassName), so SQLite uses
                ' it only for queries that also compare UPPER(SchemaClassName), which gives
                ' case-insensitive name lookups.
                Call New SqliteCommand(sSQL, sqlDBConnection).ExecuteNonQuery()
                '
                'Index For Schema Class
                '
                Call New SqliteCommand("CREATE INDEX IF NOT EXISTS idx_SchemaClass_SchemaClassName ON SchemaClass (UPPER(SchemaClassName));", sqlDBConnection).ExecuteNonQuery()
                Call New SqliteCommand("CREATE INDEX IF NOT EXISTS idx_SchemaClass_IDSchemaClass ON SchemaClass (IDSchemaClass);", sqlDBConnection).ExecuteNonQuery()
            End If
            dtrReader = Nothing
        Catch ex As Exception
            ' The error is not rethrown, so the caller carries on; it goes to InsertErrorLog with
            ' this method's name and "Procedure".
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates ADObject, which holds one row per directory object with its domain controller,
    ''' class, path, GUIDs and attribute count.
    ''' </summary>
    Public Sub CreateTADObject()
        '
        'THIS PROCEDURE CREATE THE TABLE ADOBJECT
        '
        Dim sSQL As String
        Dim dtrReader As SqliteDataReader
        Dim blnExist As Boolean = False
        Try
            ' This is the same existence test as in CreateTSchemaClass, using a reader that is
            ' read to its end.
            dtrReader = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='ADObject';", sqlDBConnection).ExecuteReader
            While dtrReader.Read
                If dtrReader.GetString(0) = "ADObject" Then
                    blnExist = True
                End If
            End While

            If blnExist = False Then
                '
                'Table Create
                '
                sSQL = "CREATE TABLE IF NOT EXISTS ADObject("
                sSQL += "IDAdObject           INTEGER NOT NULL CONSTRAINT PK_ADObject PRIMARY KEY AUTOINCREMENT,"
                ' IDDomainController and IDSchemaClass are NOT NULL, so each object must be given
                ' a controller id and a class id when it is inserted.
                sSQL += "IDDomainController   INTEGER NOT NULL,"
                sSQL += "Name                 TEXT,"
                sSQL += "Path                 TEXT,"
                sSQL += "IDSchemaClass        INTEGER NOT NULL,"
                sSQL += "ObjectGUID           TEXT,"
                ' ObjectParentGUID holds the parent's ObjectGUID as text, so the hierarchy is
                ' rebuilt by matching GUIDs rather than through an id column.
                sSQL += "ObjectParentGUID     TEXT,"
                sSQL += "ObjectAttributeCount INTEGER,"
                sSQL += "CONSTRAINT SchemaClass_ADObject_Relationship FOREIGN KEY (IDSchemaClass) REFERENCES SchemaClass (IDSchemaClass),"
                ' DomainController is not created in this file; SQLite lets this constraint be
                ' declared before that table exists.
                sSQL += "CONSTRAINT DC_ADObject_Relationship FOREIGN KEY (IDDomainController) REFERENCES DomainController (IDDomainController));"

                Call New SqliteCommand(sSQL, sqlDBConnection).ExecuteNonQuery()

                'indexes
                Call New SqliteCommand("CREATE INDEX IF NOT EXISTS idx_ADObject_IDADObject ON ADObject (IDAdObject);", sqlDBConnection).ExecuteNonQuery()
                ' This composite index serves lookups of one object by GUID within one domain
                ' controller. It also serves queries on IDDomainController alone, because that is
                ' the leading column.
                Call New SqliteCommand("CREATE INDEX IF NOT EXISTS idx_ADObject_IDDomainController_ObjectGUID ON ADObject (IDDomainController,ObjectGUID);", sqlDBConnection).ExecuteNonQuery()
                ' This index supports finding an object's children, as in WHERE ObjectParentGUID
                ' equals the parent's ObjectGUID.
                Call New SqliteCommand("CREATE INDEX IF NOT EXISTS idx_ADObject_ObjectParentGUID ON ADObject (ObjectParentGUID);", sqlDBConnection).ExecuteNonQuery()
                Call New SqliteCommand("CREATE INDEX IF NOT EXISTS idx_ADObject_IDDomainController_ObjetctGUID On ADObject (IDDomainController, ObjectGUID);", sqlDBConnection).ExecuteNonQuery()
            End If
            dtrReader = Nothing
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates AttributeName, the table of attribute names whose IDName values are referenced by
    ''' ADObjectAttribute rows.
    ''' </summary>
    Public Sub CreateTAttributeName()
        '
        'THS PROCEDURE CREATE THE TABLE ATTRIBUTENAME
        '
        Dim sSQL As String
        Dim dtrReader As SqliteDataReader
        Dim blnExist As Boolean = False

        Try
            ' If no row comes back, the table is missing, blnExist stays False, and the table is
            ' created below.
            dtrReader = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='AttributeName';", sqlDBConnection).ExecuteReader
            While dtrReader.Read
                If dtrReader.GetString(0) = "AttributeName" Then
                    blnExist = True
                End If
            End While

            If blnExist = False Then
                '
                'Table Create
                '
                sSQL = "CREATE TABLE IF NOT EXISTS AttributeName("
                sSQL += "IDName      INTEGER NOT NULL CONSTRAINT PK_AttributeName PRIMARY KEY AUTOINCREMENT,"
                sSQL += "Name        TEXT,"
                sSQL += "Description TEXT);"
                Call New SqliteCommand(sSQL, sqlDBConnection).ExecuteNonQuery()

                'indexes
                Call New SqliteCommand("CREATE INDEX idx_AttributeName_Name ON AttributeName (UPPER(Name));", sqlDBConnection).ExecuteNonQuery()
                Call New SqliteCommand("CREATE INDEX idx_AttributeName_IDName ON AttributeName (IDName);", sqlDBConnection).ExecuteNonQuery()
            End If
            dtrReader = Nothing
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates AttributeValue, which stores attribute values as text under an IDValue that
    ''' ADObjectAttribute rows refer to.
    ''' </summary>
    Public Sub CreateTAttributeValue()
        '
        'THIS PROCEDURE CREATES THE TABLE ATTRIBUTEVALUE
        '
        Dim sSQL As String
        Dim dtrReader As SqliteDataReader
        Dim blnExist As Boolean = False

        Try
            dtrReader = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='AttributeValue';", sqlDBConnection).ExecuteReader
            While dtrReader.Read
                If dtrReader.GetString(0) = "AttributeValue" Then
                    blnExist = True
                End If
            End While

            If blnExist = False Then
                '
                'Table Ceate
                '
                sSQL = "CREATE TABLE IF NOT EXISTS AttributeValue("
                sSQL += "IDValue INTEGER NOT NULL CONSTRAINT PK_AttributeValue PRIMARY KEY AUTOINCREMENT,"
                ' Value is the only data column and it is TEXT; the AttributeType text column is
                ' kept on the ADObjectAttribute linking row instead.
                sSQL += "Value   TEXT);"
                ' The Value index created next lets an existing value be found by an exact text
                ' match.
                Call New SqliteCommand(sSQL, sqlDBConnection).ExecuteNonQuery()

                'indexes
                Call New SqliteCommand("CREATE INDEX IF NOT EXISTS idx_AttributeValue_Value ON AttributeValue (Value);", sqlDBConnection).ExecuteNonQuery()
                Call New SqliteCommand("CREATE INDEX IF NOT EXISTS idx_AttributeValue_IDValue ON AttributeValue (IDValue);", sqlDBConnection).ExecuteNonQuery()
            End If
            dtrReader = Nothing
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates ADObjectAttribute, the linking table: each row pairs one ADObject with one
    ''' AttributeName id and one AttributeValue id, so an object with three attributes has three
    ''' rows.
    ''' </summary>
    Public Sub CreateTADObjectAttribute()
        '
        'THIS PROCEDURE CREATES THE TABLE ADOBJECTATTRIBUTE
        '
        Dim sSQL As String
        Dim dtrReader As SqliteDataReader
        Dim blnExist As Boolean = False
        Try
            dtrReader = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='ADObjectAttribute';", sqlDBConnection).ExecuteReader
            While dtrReader.Read
                If dtrReader.GetString(0) = "ADObjectAttribute" Then
                    blnExist = True
                End If
            End While

            If blnExist = False Then
                '
                'Table Create
                '
                sSQL = "CREATE TABLE IF NOT EXISTS ADObjectAttribute("
                ' All three id columns are NOT NULL, so a row can be inserted only once the object
                ' id, name id and value id are known.
                sSQL += "IDAdObject          INTEGER NOT NULL,"
                sSQL += "IDAdObjectAttribute INTEGER NOT NULL CONSTRAINT PK_ADObjectAttribute PRIMARY KEY AUTOINCREMENT,"
                sSQL += "IDName              INTEGER NOT NULL,"
                sSQL += "IDValue             INTEGER NOT NULL,"
                sSQL += "AttributeType       TEXT,"
                sSQL += "CONSTRAINT AtributeName_ADObjectAtribute_Relationship FOREIGN KEY (IDName) REFERENCES AttributeName (IDName),"
                sSQL += "CONSTRAINT ADObject_ADObjectAttribute_Relationship FOREIGN KEY (IDAdObject) REFERENCES ADObject (IDAdObject),"
                sSQL += "CONSTRAINT AttributeValue_ADObjectAttribute_Relationship FOREIGN KEY (IDValue) REFERENCES AttributeValue (IDValue));"
                Call New SqliteCommand(sSQL, sqlDBConnection).ExecuteNonQuery()

                'indexes
                Call New SqliteCommand("CREATE INDEX IF NOT EXISTS idx_ADObjectAttribute_IDADObjectAttribute ON ADObjectAttribute (IDAdObjectAttribute);", sqlDBConnection).ExecuteNonQuery()
                ' With IDAdObject as the first column, this index finds every attribute row of one
                ' object and returns them in IDAdObjectAttribute order.
                Call New SqliteCommand("CREATE INDEX IF NOT EXISTS idx_ADObjectAttribute_IDADObject_IDADObjectAttribute ON ADObjectAttribute (IDAdObject,IDAdObjectAttribute);", sqlDBConnection).ExecuteNonQuery()
            End If
            dtrReader = Nothing
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
#End Region
End Module
