' Builds a parameterized UPDATE or INSERT statement for one table from column/value pairs and runs
' it on the NSql connection given to the constructor. Callers first queue value columns with
' AddItem and, for updates, filter columns with AddWhereItem, then call RunUpdate or RunInsert.
' Each run writes the SQL text, prepares it with PrePareQuery, adds one parameter per queued item
' converted by its declared SqlDbType, and executes it with Query. Any False result or exception
' becomes a False return. Queued items are never cleared, so a second run repeats them plus
' anything added since.
Imports System.Text

Public Class SqlBuilder
    ''' <summary>
    ''' One queued column. Type holds the SqlDbType value as an Integer, and Size is passed on only
    ''' for VarChar, Char and NVarChar items.
    ''' </summary>
    Private Structure SqlItem
        Dim Column As String
        Dim Value As Object
        Dim Type As Integer
        Dim Size As Integer
    End Structure

    Private _Cn As NSql
    Private _TableName As String

    Public Property Cn() As NSql
        Get
            Return _Cn
        End Get
        Set(ByVal value As Cyvinex.NSql)
            _Cn = value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property


    ''' <summary>
    ''' Each Add call grows its array by one element, so each array holds exactly its count plus one
    ''' items. _Count and _WhereCount are the last used index; -1 means empty, so the 0 To -1 loops
    ''' run zero times.
    ''' </summary>
    Private Item() As SqlItem
    Private WhereItem() As SqlItem
    Private _Count As Integer = -1
    Private _WhereCount As Integer = -1
    ''' <summary>
    ''' These are the separators written before the next SET or WHERE piece. RunUpdate swaps them to
    ''' a comma and AND after their first use.
    ''' </summary>
    Private WhereString As String = " WHERE "
    Private UpdateSetString As String = " SET "

    Public Sub New(ByVal Connection As NSql)
        _Cn = Connection
    End Sub

    ''' <summary>
    ''' Queues a filter column for RunUpdate, matched with = and joined to other filters by AND;
    ''' RunInsert ignores these. It always returns True.
    ''' </summary>
    Public Function AddWhereItem(ByVal Column As String, ByVal Value As Object, ByVal Type As SqlDbType, Optional ByVal Size As Integer = 0) As Boolean
        _WhereCount += 1
        ReDim Preserve WhereItem(_WhereCount)
        WhereItem(_WhereCount).Column = Column
        WhereItem(_WhereCount).Type = Type
        WhereItem(_WhereCount).Value = Value
        WhereItem(_WhereCount).Size = Size
        Return True
    End Function

    ''' <summary>
    ''' Queues a column for the SET list of RunUpdate or for the column and VALUES lists of
    ''' RunInsert. ReDim Preserve keeps earlier items while adding the new slot.
    ''' </summary>
    Public Function AddItem(ByVal Column As String, ByVal Value As Object, ByVal Type As SqlDbType, Optional ByVal Size As Integer = 0) As Boolean
        _Count += 1
        ReDim Preserve Item(_Count)
        Item(_Count).Column = Column
        Item(_Count).Type = Type
        Item(_Count).Value = Value
        Item(_Count).Size = Size
        Return True
    End Function

    Public Function RunUpdate() As Boolean
        Dim strB As New StringBuilder

        ' The separators start again from SET and WHERE, so the builder can run again.
        UpdateSetString = " SET "
        WhereString = " WHERE "
        ' With items Name and Age and filter Id on table T, the text becomes " UPDATE T  SET
        ' Name=@Name , Age=@Age WHERE Id=@W_Id".
        strB.Append(" UPDATE ")
        strB.Append(TableName)
        strB.Append(" ")

        For n As Integer = 0 To _Count
            ' The first pass writes SET and then switches the separator, so each later column is
            ' preceded by a comma.
            strB.Append(UpdateSetString)
            UpdateSetString = " , "
            strB.Append(Item(n).Column)
            strB.Append("=@")
            ' The parameter name is the column name; a filter's is W_ and the column name, so a
            ' column that is both set and filtered gets two parameters.
            strB.Append(Item(n).Column)
        Next

        ' With no filter items no WHERE clause is written, and the update then applies to every
        ' row of the table.
        For n As Integer = 0 To _WhereCount
            strB.Append(WhereString)
            WhereString = " AND "
            strB.Append(WhereItem(n).Column)
            strB.Append("=@W_")
            strB.Append(WhereItem(n).Column)
        Next

        ' Column and table names go into the text as given, and only values are sent as
        ' parameters. Parameters are added after the text is prepared and before Query runs.
        Try
            ' A False result is raised as an exception so that it leaves through the same Catch as
            ' conversion errors.
            If Not _Cn.PrePareQuery(strB.ToString) Then Throw New Exception()

            For n As Integer = 0 To _Count
                ' Each value is converted to the type its SqlDbType names, and a value that cannot
                ' convert, such as text for Int, throws so the method returns False. Text and
                ' NText pass size 0, Bit goes as an Integer, and DateTime uses the overload
                ' without a type.
                Select Case Item(n).Type
                    Case SqlDbType.VarChar
                        _Cn.AddParm(Item(n).Column, CStr(Item(n).Value), NSql.StrSqlType.SqlVarChar, Item(n).Size)
                    Case SqlDbType.Char
                        _Cn.AddParm(Item(n).Column, CStr(Item(n).Value), NSql.StrSqlType.SqlChar, Item(n).Size)
                    Case SqlDbType.Text
                        _Cn.AddParm(Item(n).Column, CStr(Item(n).Value), NSql.StrSqlType.SqlText, 0)
                    Case SqlDbType.NVarChar
                        _Cn.AddParm(Item(n).Column, CStr(Item(n).Value), NSql.StrSqlType.SqlNVarChar, Item(n).Size)
                    Case SqlDbType.NText
                        _Cn.AddParm(Item(n).Column, CStr(Item(n).Value), NSql.StrSqlType.SqlNText, 0)

                    Case SqlDbType.Int
                        _Cn.AddParm(Item(n).Column, CInt(Item(n).Value), NSql.NumSqlType.SqlInt)
                    Case SqlDbType.TinyInt
                        _Cn.AddParm(Item(n).Column, CInt(Item(n).Value), NSql.NumSqlType.SqlTinyInt)
                    Case SqlDbType.Bit
                        _Cn.AddParm(Item(n).Column, CInt(Item(n).Value), NSql.NumSqlType.SqlBit)
                    Case SqlDbType.Decimal
                        _Cn.AddParm(Item(n).Column, CDec(Item(n).Value), NSql.NumSqlType.SqlDecimal)
                    Case SqlDbType.Money
                        _Cn.AddParm(Item(n).Column, CDec(Item(n).Value), NSql.NumSqlType.SqlMoney)
                    Case SqlDbType.Float
                        _Cn.AddParm(Item(n).Column, CDbl(Item(n).Value), NSql.NumSqlType.SqlFloat)
                    Case SqlDbType.DateTime
                        _Cn.AddParm(Item(n).Column, CDate(Item(n).Value))
                End Select
            Next

            For n As Integer = 0 To _WhereCount
                ' These are the same conversions as the SET loop, but each parameter name gets the
                ' W_ prefix to match the text built above.
                Select Case WhereItem(n).Type
                    Case SqlDbType.VarChar
                        _Cn.AddParm("W_" & WhereItem(n).Column, CStr(WhereItem(n).Value), NSql.StrSqlType.SqlVarChar, WhereItem(n).Size)
                    Case SqlDbType.Char
                        _Cn.AddParm("W_" & WhereItem(n).Column, CStr(WhereItem(n).Value), NSql.StrSqlType.SqlChar, WhereItem(n).Size)
                    Case SqlDbType.Text
                        _Cn.AddParm("W_" & WhereItem(n).Column, CStr(WhereItem(n).Value), NSql.StrSqlType.SqlText, 0)
                    Case SqlDbType.NVarChar
                        _Cn.AddParm("W_" & WhereItem(n).Column, CStr(WhereItem(n).Value), NSql.StrSqlType.SqlNVarChar, WhereItem(n).Size)
                    Case SqlDbType.NText
                        _Cn.AddParm("W_" & WhereItem(n).Column, CStr(WhereItem(n).Value), NSql.StrSqlType.SqlNText, 0)

                    Case SqlDbType.Int
                        _Cn.AddParm("W_" & WhereItem(n).Column, CInt(WhereItem(n).Value), NSql.NumSqlType.SqlInt)
                    Case SqlDbType.TinyInt
                        _Cn.AddParm("W_" & WhereItem(n).Column, CInt(WhereItem(n).Value), NSql.NumSqlType.SqlTinyInt)
                    Case SqlDbType.Bit
                        _Cn.AddParm("W_" & WhereItem(n).Column, CInt(WhereItem(n).Value), NSql.NumSqlType.SqlBit)
                    Case SqlDbType.Decimal
                        _Cn.AddParm("W_" & WhereItem(n).Column, CDec(WhereItem(n).Value), NSql.NumSqlType.SqlDecimal)
                    Case SqlDbType.Money
                        _Cn.AddParm("W_" & WhereItem(n).Column, CDec(WhereItem(n).Value), NSql.NumSqlType.SqlMoney)
                    Case SqlDbType.Float
                        _Cn.AddParm("W_" & WhereItem(n).Column, CDbl(WhereItem(n).Value), NSql.NumSqlType.SqlFloat)
                    Case SqlDbType.DateTime
                        _Cn.AddParm("W_" & WhereItem(n).Column, CDate(WhereItem(n).Value))
                End Select
            Next

            If Not _Cn.Query() Then Throw New Exception()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function RunInsert() As Boolean
        Dim strB As New System.Text.StringBuilder

        ' With items A and B on table T, the text becomes " INSERT INTO T (A,B) VALUES (@A,@B)".
        ' Items queued by AddWhereItem play no part in an insert.
        strB.Append(" INSERT INTO ")
        strB.Append(TableName)
        strB.Append(" (")
        For n As Integer = 0 To _Count
            strB.Append(Item(n).Column)

            ' The last column closes the list and opens VALUES instead of writing a comma.
            If n <> _Count Then
                strB.Append(",")
            Else
                strB.Append(") VALUES (")
            End If
        Next

        ' Placeholders follow the same order as the column list, and each is named after its
        ' column.
        For n As Integer = 0 To _Count
            strB.Append("@")
            strB.Append(Item(n).Column)

            If n <> _Count Then
                strB.Append(",")
            Else
                strB.Append(")")
            End If
        Next

        Try
            If Not _Cn.PrePareQuery(strB.ToString) Then Throw New Exception()

            For n As Integer = 0 To _Count
                ' This is the same type mapping as RunUpdate; the Bit and Decimal cases are only
                ' listed in a different order.
                Select Case Item(n).Type
                    Case SqlDbType.VarChar
                        _Cn.AddParm(Item(n).Column, CStr(Item(n).Value), NSql.StrSqlType.SqlVarChar, Item(n).Size)
                    Case SqlDbType.Char
                        _Cn.AddParm(Item(n).Column, CStr(Item(n).Value), NSql.StrSqlType.SqlChar, Item(n).Size)
                    Case SqlDbType.Text
                        _Cn.AddParm(Item(n).Column, CStr(Item(n).Value), NSql.StrSqlType.SqlText, 0)
                    Case SqlDbType.NVarChar
                        _Cn.AddParm(Item(n).Column, CStr(Item(n).Value), NSql.StrSqlType.SqlNVarChar, Item(n).Size)
                    Case SqlDbType.NText
                        _Cn.AddParm(Item(n).Column, CStr(Item(n).Value), NSql.StrSqlType.SqlNText, 0)

                    Case SqlDbType.Int
                        _Cn.AddParm(Item(n).Column, CInt(Item(n).Value), NSql.NumSqlType.SqlInt)
                    Case SqlDbType.TinyInt
                        _Cn.AddParm(Item(n).Column, CInt(Item(n).Value), NSql.NumSqlType.SqlTinyInt)
                    Case SqlDbType.Decimal
                        _Cn.AddParm(Item(n).Column, CDec(Item(n).Value), NSql.NumSqlType.SqlDecimal)
                    Case SqlDbType.Bit
                        _Cn.AddParm(Item(n).Column, CInt(Item(n).Value), NSql.NumSqlType.SqlBit)
                    Case SqlDbType.Money
                        _Cn.AddParm(Item(n).Column, CDec(Item(n).Value), NSql.NumSqlType.SqlMoney)
                    Case SqlDbType.Float
                        _Cn.AddParm(Item(n).Column, CDbl(Item(n).Value), NSql.NumSqlType.SqlFloat)
                    Case SqlDbType.DateTime
                        _Cn.AddParm(Item(n).Column, CDate(Item(n).Value))
                End Select
            Next

            If Not _Cn.Query() Then Throw New Exception()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
