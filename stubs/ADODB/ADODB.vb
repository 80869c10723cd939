' Stand-in for ADO (the ADODB COM library, msado15.dll), which Mono does not have. The business
' layer hands the pages its query results as ADODB recordsets; here a Recordset is a cursor over a
' System.Data.DataTable, with only the members the pages call. Connection runs the directory
' searches of the ADSI provider ("ADsDSOObject") through OpenLDAP's ldapsearch (Debian ldap-utils).

Namespace Global.ADODB

    Public Class Recordset
        Private mTable As DataTable
        Private mPosition As Integer
        Private mSort As String = ""
        Private mState As ObjectStateEnum

        ' An empty, closed recordset.
        Public Sub New()
            Me.New(New DataTable())
        End Sub

        Friend Sub New(ByVal table As DataTable)
            mTable = table
            mState = ObjectStateEnum.adStateOpen
        End Sub

        Friend ReadOnly Property Table() As DataTable
            Get
                Return mTable
            End Get
        End Property

        ' Index of the current row; Table.Rows.Count when EOF.
        Friend ReadOnly Property Position() As Integer
            Get
                Return mPosition
            End Get
        End Property

        Friend Function CurrentRow() As DataRow
            If mPosition >= mTable.Rows.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            Return mTable.Rows(mPosition)
        End Function

        Public ReadOnly Property Fields() As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Field
            Get
                Return Fields(index)
            End Get
        End Property

        Public ReadOnly Property EOF() As Boolean
            Get
                Return mPosition >= mTable.Rows.Count
            End Get
        End Property

        Public ReadOnly Property BOF() As Boolean
            Get
                Return mTable.Rows.Count = 0
            End Get
        End Property

        ''' <summary>
        ''' Always the number of rows held, while ADO reports -1 when the cursor type cannot give a
        ''' count.
        ''' </summary>
        Public ReadOnly Property RecordCount() As Integer
            Get
                Return mTable.Rows.Count
            End Get
        End Property

        ' "Col Asc, Col2 Desc": the rows are put in that order and the cursor goes to the first.
        Public Property Sort() As String
            Get
                Return mSort
            End Get
            Set(ByVal value As String)
                mSort = value
                ' A blank Sort leaves the rows in their current order, while ADO restores the
                ' original order when Sort is set to an empty string.
                If Trim(value) <> "" Then mTable = New DataView(mTable, "", value, DataViewRowState.CurrentRows).ToTable()
                mPosition = 0
            End Set
        End Property

        Public Property ActiveConnection() As Object

        Public ReadOnly Property State() As ObjectStateEnum
            Get
                Return mState
            End Get
        End Property

        ''' <summary>
        ''' At EOF this does nothing, while ADO raises an error when MoveNext is called with EOF
        ''' already True.
        ''' </summary>
        Public Sub MoveNext()
            If mPosition < mTable.Rows.Count Then mPosition += 1
        End Sub

        Public Sub MoveFirst()
            mPosition = 0
        End Sub

        ''' <summary>
        ''' After Close the object still behaves as an empty open cursor (EOF is True), while ADO
        ''' raises "operation is not allowed when the object is closed" for most members.
        ''' </summary>
        Public Sub Close()
            mTable = New DataTable()
            mPosition = 0
            mState = ObjectStateEnum.adStateClosed
        End Sub
    End Class

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Class RecordsetClass
        Inherits Recordset

        Public Sub New()
        End Sub

        Friend Sub New(ByVal table As DataTable)
            MyBase.New(table)
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly mRecordset As Recordset

        Friend Sub New(ByVal rs As Recordset)
            mRecordset = rs
        End Sub

        ' By name (any case) or by ordinal.
        Default Public ReadOnly Property Item(ByVal index As Object) As Field
            Get
                Dim ordinal As Integer = -1
                If TypeOf index Is String Then
                    ordinal = mRecordset.Table.Columns.IndexOf(CStr(index))
                ElseIf IsNumeric(index) Then
                    ordinal = CInt(index)
                End If
                If ordinal < 0 Or ordinal >= mRecordset.Table.Columns.Count Then
                    Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & CStr(index))
                End If
                Return New Field(mRecordset, ordinal)
            End Get
        End Property
    End Class

    ' The value of one column in the current row. It converts like its Value, so rs("col") can be
    ' compared or assigned where the code expects the value itself.
    Public Class Field
        Implements IConvertible

        Private ReadOnly mRecordset As Recordset
        Private ReadOnly mOrdinal As Integer

        Friend Sub New(ByVal rs As Recordset, ByVal ordinal As Integer)
            mRecordset = rs
            mOrdinal = ordinal
        End Sub

        ' NULL is DBNull.Value.
        Public ReadOnly Property Value() As Object
            Get
                Return mRecordset.CurrentRow()(mOrdinal)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Convert.ToString(Value)
        End Function

        Public Shared Operator =(ByVal a As Field, ByVal b As Object) As Boolean
            Return a.Value = b
        End Operator

        Public Shared Operator <>(ByVal a As Field, ByVal b As Object) As Boolean
            Return a.Value <> b
        End Operator

        Public Shared Operator =(ByVal a As Object, ByVal b As Field) As Boolean
            Return a = b.Value
        End Operator

        Public Shared Operator <>(ByVal a As Object, ByVal b As Field) As Boolean
            Return a <> b.Value
        End Operator

        Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
            Return Convert.GetTypeCode(Value)
        End Function

        Public Overloads Function ToString(ByVal provider As IFormatProvider) As String Implements IConvertible.ToString
            Return Convert.ToString(Value, provider)
        End Function

        Public Function ToBoolean(ByVal provider As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
            Return Convert.ToBoolean(Value, provider)
        End Function

        Public Function ToByte(ByVal provider As IFormatProvider) As Byte Implements IConvertible.ToByte
            Return Convert.ToByte(Value, provider)
        End Function

        Public Function ToChar(ByVal provider As IFormatProvider) As Char Implements IConvertible.ToChar
            Return Convert.ToChar(Value, provider)
        End Function

        Public Function ToDateTime(ByVal provider As IFormatProvider) As Date Implements IConvertible.ToDateTime
            Return Convert.ToDateTime(Value, provider)
        End Function

        Public Function ToDecimal(ByVal provider As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
            Return Convert.ToDecimal(Value, provider)
        End Function

        Public Function ToDouble(ByVal provider As IFormatProvider) As Double Implements IConvertible.ToDouble
            Return Convert.ToDouble(Value, provider)
        End Function

        Public Function ToInt16(ByVal provider As IFormatProvider) As Short Implements IConvertible.ToInt16
            Return Convert.ToInt16(Value, provider)
        End Function

        Public Function ToInt32(ByVal provider As IFormatProvider) As Integer Implements IConvertible.ToInt32
            Return Convert.ToInt32(Value, provider)
        End Function

        Public Function ToInt64(ByVal provider As IFormatProvider) As Long Implements IConvertible.ToInt64
            Return Convert.ToInt64(Value, provider)
        End Function

        Public Function ToSByte(ByVal provider As IFormatProvider) As SByte Implements IConvertible.ToSByte
            Return Convert.ToSByte(Value, provider)
        End Function

        Public Function ToSingle(ByVal provider As IFormatProvider) As Single Implements IConvertible.ToSingle
            Return Convert.ToSingle(Value, provider)
        End Function

        Public Function ToUInt16(ByVal provider As IFormatProvider) As UShort Implements IConvertible.ToUInt16
            Return Convert.ToUInt16(Value, provider)
        End Function

        Public Function ToUInt32(ByVal provider As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
            Return Convert.ToUInt32(Value, provider)
        End Function

        Public Function ToUInt64(ByVal provider As IFormatProvider) As ULong Implements IConvertible.ToUInt64
            Return Convert.ToUInt64(Value, provider)
        End Function

        Public Function ToType(ByVal conversionType As Type, ByVal provider As IFormatProvider) As Object Implements IConvertible.ToType
            Return Convert.ChangeType(Value, conversionType, provider)
        End Function
    End Class

    ' Declared by a few pages, never used.
    Public Class Command
    End Class

    ' Used only for directory searches: Provider "ADsDSOObject", then
    ' Execute("<LDAP://server>;(filter);attr1,attr2;subtree"). Other SQL goes to the database.
    Public Class Connection
        Private ReadOnly mProperties As New Hashtable(StringComparer.OrdinalIgnoreCase)

        Public Property Provider() As String = ""

        ' "User ID", "Password", "Encrypt Password".
        Public Property Properties(ByVal name As String) As Object
            Get
                ' A plain name-to-value table: a name that was never set gives Nothing, while
                ' ADO's Properties collection raises an error for an unknown name and returns
                ' Property objects.
                Return mProperties(name)
            End Get
            Set(ByVal value As Object)
                mProperties(name) = value
            End Set
        End Property

        ''' <summary>
        ''' Does nothing and ignores the connection string; ADO would open a connection here.
        ''' </summary>
        Public Sub Open(Optional ByVal connectionString As String = "")
        End Sub

        Public Sub Close()
        End Sub

        Public Function Execute(ByVal commandText As String) As Recordset
            ' For any provider other than ADsDSOObject, the text goes straight to
            ' Biz.SqlServer.Query whatever connection string or properties were set, unlike ADO,
            ' which runs it through the connection's own provider.
            If String.Compare(Provider, "ADsDSOObject", True) <> 0 Then Return New Recordset(Global.Biz.SqlServer.Query(commandText))

            ' One column per attribute asked for, one row per entry found; first value of each attribute.
            ' The search runs as an ldapsearch process, which closes its connection when it ends: under Mono,
            ' System.DirectoryServices leaves Novell LdapConnections whose finalizers can end the whole process.
            ' "LDAP://host:port/base DN"; a simple bind with "User ID", the password passed on standard input.
            Dim parts() As String = commandText.Split(";"c)
            Dim path As String = parts(0).Trim().TrimStart("<"c).TrimEnd(">"c).Replace("GC://", "LDAP://")
            If path.Contains("//") Then path = path.Substring(path.IndexOf("//") + 2)
            Dim base As String = If(path.Contains("/"), Uri.UnescapeDataString(path.Substring(path.IndexOf("/"c) + 1)), "")
            Dim scope As String = "sub"
            If parts.Length > 3 AndAlso LCase(Trim(parts(3))) = "onelevel" Then scope = "one"
            If parts.Length > 3 AndAlso LCase(Trim(parts(3))) = "base" Then scope = "base"
            Dim user As String = CStr(mProperties("User ID") & "")
            Dim args As String = "-x -LLL -o ldif-wrap=no -H " & Quote("ldap://" & path.Split("/"c)(0)) & " -b " & Quote(base) & " -s " & scope
            If user <> "" Then args &= " -D " & Quote(user) & " -y /dev/stdin"
            args &= " " & Quote(parts(1).Trim())
            Dim table As New DataTable()
            For Each attr As String In parts(2).Split(","c)
                If Trim(attr) <> "" AndAlso Not table.Columns.Contains(Trim(attr)) Then
                    table.Columns.Add(Trim(attr), GetType(Object))
                    args &= " " & Quote(Trim(attr))
                End If
            Next
            Dim psi As New Diagnostics.ProcessStartInfo("ldapsearch", args)
            psi.UseShellExecute = False
            psi.RedirectStandardInput = True
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            psi.StandardOutputEncoding = Text.Encoding.UTF8
            Dim output As String
            Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
                If user <> "" Then p.StandardInput.Write(CStr(mProperties("Password") & ""))
                p.StandardInput.Close()
                Dim errors As Threading.Tasks.Task(Of String) = p.StandardError.ReadToEndAsync()
                output = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                ' As System.DirectoryServices did, a time or size limit or a referral ends the results without an error.
                If Array.IndexOf(New Integer() {0, 3, 4, 10}, p.ExitCode) < 0 Then Throw New InvalidOperationException("ldapsearch: " & Trim(errors.Result))
            End Using
            ' LDIF: an entry is "dn: ..." and "attribute: value" lines (":: " base64), entries parted by a blank line.
            Dim row As DataRow = Nothing
            For Each line As String In (output & vbLf).Split(ControlChars.Lf)
                Dim colon As Integer = line.IndexOf(":"c)
                If line = "" Then
                    If row IsNot Nothing Then table.Rows.Add(row)
                    row = Nothing
                ElseIf line.StartsWith("dn:") Then
                    row = table.NewRow()
                ElseIf row IsNot Nothing AndAlso colon > 0 AndAlso table.Columns.Contains(line.Substring(0, colon)) Then
                    Dim value As String = line.Substring(colon + 1)
                    If value.StartsWith(":") Then value = Text.Encoding.UTF8.GetString(Convert.FromBase64String(value.Substring(1).Trim())) Else value = value.TrimStart(" "c)
                    If IsDBNull(row(line.Substring(0, colon))) Then row(line.Substring(0, colon)) = value
                End If
            Next
            table.AcceptChanges()
            Return New Recordset(table)
        End Function

        ' One argument as Mono's Process splits them (the POSIX shell's quoting): in single quotes.
        Private Shared Function Quote(ByVal value As String) As String
            Return "'" & value.Replace("'", "'\''") & "'"
        End Function
    End Class

End Namespace
