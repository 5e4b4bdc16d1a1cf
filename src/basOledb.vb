' Wraps a set of module-wide OLE DB connections with helpers that test whether tables, columns and
' primary keys exist, run SQL that returns a row count or a single value, and report whether the
' ACE 12.0 provider is registered. Most helpers take a small number that picks the connection: 0
' (and in several helpers any unmatched value) means PD_connection_DATA, 1 PD_connection_WORK, 2
' PDCONNECTION_HOJYO, and 3 either a connection passed in or, for the scalar query,
' PDCONNECTION_POST. Where an OpenClose flag exists, False makes the helper open a closed
' connection and close it afterwards, while True uses the connection as the caller left it.
' Failures come back as return values such as False, -1 or an empty string instead of being
' raised.
Option Explicit On

Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.OleDb

Module basOledb
    ''' <summary>
    ''' These connections are created empty and shared by the whole program; nothing in this module
    ''' sets their connection strings, and the helpers below treat an empty ConnectionString as no
    ''' database and return early.
    ''' </summary>
    Public PDCONNECTION_PJOB As New OleDb.OleDbConnection                              'データコネクション
    ''' <summary>
    ''' In this module PDCONNECTION_POST is reached only through selector 3 of PF_EXECUTESCALAR.
    ''' </summary>
    Public PDCONNECTION_POST As New OleDb.OleDbConnection                              'データコネクション

    Public PD_connection_DATA As New OleDb.OleDbConnection                              'データコネクション
    Public PD_connection_WORK As New OleDb.OleDbConnection                              'ワークコネクション

    Public PDCONNECTION_HOJYO As New OleDb.OleDbConnection                              'データコネクション

    '現在の接続にテーブルが存在するかのチェック
    Public Function PF_SETMDB_TABLEEXISTS(ByVal Be_Tbl As String, setConnection As OleDbConnection) As Boolean

        ' Looks up a table name in the schema of the connection the caller passes, which must
        ' already be open because this function neither opens nor closes it. Any error, including
        ' a closed or Nothing connection, shows the message in a box and leaves the result at its
        ' default False.
        On Error GoTo L_ERR


        Dim Ad_Tbl As New DataTable
        Dim Ae_Def As New DataView


        ' The restriction array filters on the fourth schema column, TABLE_TYPE, so only user
        ' tables are listed and views or system tables never match.
        Ad_Tbl = setConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
        Ae_Def = Ad_Tbl.DefaultView

        With Ae_Def


            ' The name is placed between single quotes in the filter, so a name that itself
            ' contains a quote makes the expression invalid and sends control to L_ERR.
            .RowFilter = "Table_Name='" & Be_Tbl & "'"   '結合ソースの値

            ' Count is the number of schema rows whose Table_Name equals the name, compared
            ' without regard to case since DataTable.CaseSensitive defaults to False.
            If .Count = 0 Then

                PF_SETMDB_TABLEEXISTS = False

            Else

                PF_SETMDB_TABLEEXISTS = True

            End If

        End With

        Ae_Def.Dispose()
        Ad_Tbl.Dispose()


        Exit Function

L_ERR:

        MsgBox(Err.Description)
        Exit Function


    End Function


    ''' <summary>
    ''' Checks up to ten table names against a single schema read, writing True into the ByRef
    ''' result that pairs with each name found. Results are only ever set to True, never reset, so
    ''' callers must pass variables that start as False. An empty connection string on the chosen
    ''' connection exits before any result is touched.
    ''' </summary>
    Public Sub PF_TABLEEXISTSFOR(ByVal No_Mdb As Integer, Optional ByVal Be_Tbl0 As String = "", _
                                 Optional ByRef Be_Ret0 As Boolean = False, _
                                 Optional ByVal Be_Tbl1 As String = "", _
                                 Optional ByRef Be_Ret1 As Boolean = False, _
                                 Optional ByVal Be_Tbl2 As String = "", _
                                 Optional ByRef Be_Ret2 As Boolean = False, _
                                 Optional ByVal Be_Tbl3 As String = "", _
                                 Optional ByRef Be_Ret3 As Boolean = False, _
                                 Optional ByVal Be_Tbl4 As String = "", _
                                 Optional ByRef Be_Ret4 As Boolean = False, _
                                 Optional ByVal Be_Tbl5 As String = "", _
                                 Optional ByRef Be_Ret5 As Boolean = False, _
                                 Optional ByVal Be_Tbl6 As String = "", _
                                 Optional ByRef Be_Ret6 As Boolean = False, _
                                 Optional ByVal Be_Tbl7 As String = "", _
                                 Optional ByRef Be_Ret7 As Boolean = False, _
                                 Optional ByVal Be_Tbl8 As String = "", _
                                 Optional ByRef Be_Ret8 As Boolean = False, _
                                 Optional ByVal Be_Tbl9 As String = "", _
                                 Optional ByRef Be_Ret9 As Boolean = False)


        'オプションによる引数を開いた数分いれる
        'Be_Ret項目を用意していない場合は追加する
        On Error GoTo L_ERR_CLOSE


        Dim Ad_Tbl As New DataTable
        Dim Ae_row As Integer

        ' Selector 1 reads the work connection and 2 the HOJYO connection, closing each straight
        ' after the schema read; any other value reads the data connection and leaves it open once
        ' opened.
        Select Case No_Mdb

            Case Is = 1

                ' Comparing with Nothing also matches an empty string, because VB string
                ' comparison treats the two as equal, so an unset connection string ends the call
                ' with every result unchanged.
                If Nothing = PD_connection_WORK.ConnectionString Then Exit Sub
                If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()

                ' GetOleDbSchemaTable needs an open connection, which is why the state check and
                ' Open come first.
                Ad_Tbl = PD_connection_WORK.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                PD_connection_WORK.Close()

            Case Is = 2

                If Nothing = PDCONNECTION_HOJYO.ConnectionString Then Exit Sub
                If PDCONNECTION_HOJYO.State = ConnectionState.Closed Then PDCONNECTION_HOJYO.Open()

                Ad_Tbl = PDCONNECTION_HOJYO.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
                PDCONNECTION_HOJYO.Close()

            Case Else

                If Nothing = PD_connection_DATA.ConnectionString Then Exit Sub
                If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

                Ad_Tbl = PD_connection_DATA.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})


        End Select

        ' Be_Tbl0 is always searched, even when empty; each later name is searched only while
        ' every earlier name was non-empty.
        For Ae_row = 0 To Ad_Tbl.Rows.Count - 1

            ' The comparison ignores case, as PF_TABLEEXISTS does through a RowFilter on a default
            ' DataTable, so the two agree on the same name.
            If String.Compare(Ad_Tbl.Rows(Ae_row)("Table_Name").ToString, Be_Tbl0, True) = 0 Then

                Be_Ret0 = True
                Exit For

            End If

        Next

        ' The first empty name ends all remaining checks: with Be_Tbl0="A", Be_Tbl1="B",
        ' Be_Tbl2="" and Be_Tbl3="C", only A and B are looked up and Be_Ret3 keeps its incoming
        ' value.
        If "" = Be_Tbl1 Then GoTo L_CLOSE


        For Ae_row = 0 To Ad_Tbl.Rows.Count - 1

            If String.Compare(Ad_Tbl.Rows(Ae_row)("Table_Name").ToString, Be_Tbl1, True) = 0 Then

                Be_Ret1 = True
                Exit For

            End If

        Next

        If "" = Be_Tbl2 Then GoTo L_CLOSE


        For Ae_row = 0 To Ad_Tbl.Rows.Count - 1

            If String.Compare(Ad_Tbl.Rows(Ae_row)("Table_Name").ToString, Be_Tbl2, True) = 0 Then

                Be_Ret2 = True
                Exit For

            End If

        Next

        If "" = Be_Tbl3 Then GoTo L_CLOSE

        For Ae_row = 0 To Ad_Tbl.Rows.Count - 1


            If String.Compare(Ad_Tbl.Rows(Ae_row)("Table_Name").ToString, Be_Tbl3, True) = 0 Then

                Be_Ret3 = True
                Exit For

            End If

        Next

        If "" = Be_Tbl4 Then GoTo L_CLOSE

        For Ae_row = 0 To Ad_Tbl.Rows.Count - 1


            If String.Compare(Ad_Tbl.Rows(Ae_row)("Table_Name").ToString, Be_Tbl4, True) = 0 Then

                Be_Ret4 = True
                Exit For

            End If

        Next


        If "" = Be_Tbl5 Then GoTo L_CLOSE


        For Ae_row = 0 To Ad_Tbl.Rows.Count - 1


            If String.Compare(Ad_Tbl.Rows(Ae_row)("Table_Name").ToString, Be_Tbl5, True) = 0 Then

                Be_Ret5 = True
                Exit For

            End If

        Next

        If "" = Be_Tbl6 Then GoTo L_CLOSE

        For Ae_row = 0 To Ad_Tbl.Rows.Count - 1


            If String.Compare(Ad_Tbl.Rows(Ae_row)("Table_Name").ToString, Be_Tbl6, True) = 0 Then

                Be_Ret6 = True
                Exit For

            End If

        Next

        If "" = Be_Tbl7 Then GoTo L_CLOSE

        For Ae_row = 0 To Ad_Tbl.Rows.Count - 1


            If String.Compare(Ad_Tbl.Rows(Ae_row)("Table_Name").ToString, Be_Tbl7, True) = 0 Then

                Be_Ret7 = True
                Exit For

            End If

        Next

        If "" = Be_Tbl8 Then GoTo L_CLOSE

        For Ae_row = 0 To Ad_Tbl.Rows.Count - 1


            If String.Compare(Ad_Tbl.Rows(Ae_row)("Table_Name").ToString, Be_Tbl8, True) = 0 Then

                Be_Ret8 = True
                Exit For

            End If

        Next

        If "" = Be_Tbl9 Then GoTo L_CLOSE


        For Ae_row = 0 To Ad_Tbl.Rows.Count - 1

            If String.Compare(Ad_Tbl.Rows(Ae_row)("Table_Name").ToString, Be_Tbl9, True) = 0 Then

                Be_Ret9 = True
                Exit For

            End If

        Next

' The normal exit only disposes the schema table; each connection's state was already settled in
' the Select above.
L_CLOSE:

        Ad_Tbl.Dispose()

        Exit Sub

' On an error the result variables keep what they held at that moment, so names checked before the
' failure may already be True.
L_ERR_CLOSE:

        ' Resume Next keeps any error raised while closing from leaving this handler.
        On Error Resume Next

        ' Only 0, 1 and 2 are matched here, so for any other selector nothing is closed.
        Select Case No_Mdb

            Case Is = 0

                PD_connection_DATA.Close()

            Case Is = 1

                PD_command_WORK.Connection.Close()

            Case Is = 2

                PDCOMMAND_HOJYO.Connection.Close()

        End Select

    End Sub

    ''' <summary>
    ''' Tests whether one table exists on the connection picked by No_Mdb, or on con when No_Mdb is
    ''' 3. With OpenClose False a closed connection is opened first; with True it must already be
    ''' open. On success the connection is left open in either mode, and any error returns False.
    ''' </summary>
    Public Function PF_TABLEEXISTS(ByVal Be_Tbl As String, Optional ByVal No_Mdb As Integer = 0, _
                                   Optional ByVal con As OleDbConnection = Nothing, _
                                   Optional ByVal OpenClose As Boolean = False) As Boolean

        On Error GoTo L_ERR_CLOSE

        Dim Ad_Tbl As New DataTable
        Dim Ae_Def As New DataView

        Select Case No_Mdb


            Case Is = 1

                ' An empty or Nothing connection string returns False without touching the
                ' connection.
                If Nothing = PD_connection_WORK.ConnectionString Then Return False

                If OpenClose = False Then

                    If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()

                    Ad_Tbl = PD_connection_WORK.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

                Else

                    ' Nothing is opened in this branch, so a closed connection makes
                    ' GetOleDbSchemaTable throw and the function returns False through
                    ' L_ERR_CLOSE.
                    Ad_Tbl = PD_connection_WORK.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

                End If


            Case Is = 2

                If Nothing = PDCONNECTION_HOJYO.ConnectionString Then Return False

                If OpenClose = False Then

                    If PDCONNECTION_HOJYO.State = ConnectionState.Closed Then PDCONNECTION_HOJYO.Open()

                    Ad_Tbl = PDCONNECTION_HOJYO.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

                Else

                    Ad_Tbl = PDCONNECTION_HOJYO.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

                End If

            Case Is = 3

                ' When con is Nothing this line throws, and the handler turns that into a False
                ' result.
                If Nothing = con.ConnectionString Then Return False

                If OpenClose = False Then

                    If con.State = ConnectionState.Closed Then con.Open()

                    Ad_Tbl = con.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

                Else

                    Ad_Tbl = con.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

                End If

            Case Else

                If Nothing = PD_connection_DATA.ConnectionString Then Return False

                If OpenClose = False Then


                    If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

                    Ad_Tbl = PD_connection_DATA.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

                Else

                    Ad_Tbl = PD_connection_DATA.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

                End If


        End Select

        Ae_Def = Ad_Tbl.DefaultView

        With Ae_Def

            ' For Be_Tbl "Orders" the filter reads Table_Name='Orders', and Count becomes 1 when
            ' the schema lists that table.
            .RowFilter = "Table_Name='" & Be_Tbl & "'"   '結合ソースの値

            If .Count = 0 Then


                PF_TABLEEXISTS = False

            Else

                PF_TABLEEXISTS = True

            End If


        End With


        Ae_Def.Dispose()

        Ad_Tbl.Dispose()


        Exit Function

' The function value is never assigned on this path, so any error yields False.
L_ERR_CLOSE:

        On Error Resume Next

        ' Selector 3 has no case here, so a passed connection is left as it was.
        Select Case No_Mdb

            Case Is = 0

                PD_connection_DATA.Close()

            Case Is = 1

                PD_command_WORK.Connection.Close()

            Case Is = 2

                PDCOMMAND_HOJYO.Connection.Close()

        End Select

        Exit Function


    End Function

    'プライマリーキーがあるテーブルか判定する
    Public Function PF_TABLE_PRIMARY(ByVal SETTABLENAME As String, Optional ByVal SETMDB As Byte = 0) As Boolean

        ' The table name is joined into the query text and every row is selected, so the whole
        ' table is read just to learn its key.
        Dim Ab_CMD As String = "Select * From " & SETTABLENAME
        Dim Ac_DA As New OleDbDataAdapter
        '検索対象のデータベースにより切り替え

        Select Case SETMDB

            ' Values other than 0, 1 and 2 keep the parameterless adapter created above.
            Case 0

                Ac_DA = New OleDbDataAdapter(Ab_CMD, PD_connection_DATA)

            Case 1

                Ac_DA = New OleDbDataAdapter(Ab_CMD, PD_connection_WORK)

            Case 2

                Ac_DA = New OleDbDataAdapter(Ab_CMD, PDCONNECTION_HOJYO)

        End Select

        ' AddWithKey makes Fill copy the source's key information into the DataTable schema;
        ' without it PrimaryKey would stay empty even for a keyed table.
        Ac_DA.MissingSchemaAction = MissingSchemaAction.AddWithKey
        Dim Ad_Tbl As New DataTable
        ' Fill opens a closed connection itself and closes it again afterwards; errors such as an
        ' unknown table are not caught here and reach the caller.
        Ac_DA.Fill(Ad_Tbl)
        ' Any key length above zero gives True, so a key of two columns counts the same as one.
        If Ad_Tbl.PrimaryKey.Length = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Reports whether a table has a column with the given name by loading the table through the
    ''' connection SETMDB selects, or through con when SETMDB is 3. Selectors above 3, a Nothing or
    ''' empty con, and any error such as an unknown table all return False.
    ''' </summary>
    Public Function PF_TABLE_FIELDCHECK(ByVal SETTABLENAME As String, _
                                        ByVal SETFIELDNAME As String, _
                                        Optional ByVal SETMDB As Byte = 0, _
                                        Optional ByVal con As OleDbConnection = Nothing) As Boolean

        Dim Ab_DT As New DataTable
        Dim Ad_DA As New OleDbDataAdapter
        Dim Ba_YES As Boolean = False


        Try

            Select Case SETMDB

                Case Is = 0

                    Ad_DA = New OleDbDataAdapter("Select * From " & SETTABLENAME, PD_connection_DATA)

                Case Is = 1

                    Ad_DA = New OleDbDataAdapter("Select * From " & SETTABLENAME, PD_connection_WORK)

                Case Is = 2

                    Ad_DA = New OleDbDataAdapter("Select * From " & SETTABLENAME, PDCONNECTION_HOJYO)

                Case Is = 3

                    If Nothing = con.ConnectionString Then Return False

                    Ad_DA = New OleDbDataAdapter("Select * From " & SETTABLENAME, con)


                Case Else

                    Return False


            End Select

            ' Every row of the table is fetched, but the answer depends only on the column list,
            ' so an empty table still answers correctly.
            Ad_DA.Fill(Ab_DT)

            Ba_YES = Ab_DT.Columns.Contains(SETFIELDNAME)
            Ab_DT.Dispose()
            Ad_DA.Dispose()


            Return Ba_YES

        Catch ex As Exception

            Return False

        End Try


    End Function

    ''' <summary>
    ''' Checks a DataTable already in memory; a Nothing table raises inside the Try and comes back
    ''' as False.
    ''' </summary>
    Public Function PF_DATATABLE_FIELDCHECK(ByVal SETFIELDNAME As String, ByVal SETDATATABLE As DataTable) As Boolean

        'データテーブルに使われているフィールドを持っているかどうか

        Try

            If SETDATATABLE.Columns.Contains(SETFIELDNAME) = True Then

                Return True

            End If

            Return False

        Catch ex As Exception

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same check through the row's owning table; a Nothing row, or a row whose Table is Nothing,
    ''' yields False.
    ''' </summary>
    Public Function PF_DATAROWS_FIELDCHECK(ByVal SETFIELDNAME As String, ByVal SETDATAROW As DataRow) As Boolean

        Try

            If SETDATAROW.Table.Columns.Contains(SETFIELDNAME) = True Then

                Return True

            End If

            Return False


        Catch ex As Exception

            Return False

        End Try


    End Function

    ''' <summary>
    ''' Runs an action query through the chosen connection's command and returns the affected-row
    ''' count, for example 3 after an INSERT that adds three rows. Selectors outside 0 to 2 return
    ''' -1, and any error shows a message box and also returns -1.
    ''' </summary>
    Public Function PF_EXECUTENONQUERY(ByVal prSql As String, _
                                       Optional ByVal prData As Byte = 0, _
                                       Optional ByVal OpenClose As Boolean = False) As Integer

       'INSERT文を実行し、追加されたデータ数を返します。現在接続を利用してロックをかけない場合
       'prData 0 接続データ　1 作業ファイル 2補助メニュー
       'このファンクションを呼ぶ前に閉じてしまって呼び出したものでは存在しないコネクションを閉じよう
       '通常は閉じる
       'オプションがあるから　OpenCloseが　Trueの時は開いた接続　Closeしない

        On Error GoTo L_ERR
        ' -1 is the failure marker; Ae_i changes only when ExecuteNonQuery completes on an
        ' OpenClose False path, while the True paths return the count directly.
        Dim Ae_i As Integer = -1

        Select Case prData

            Case Is = 0

                ' With OpenClose False the connection is opened if needed and closed after the
                ' statement, even if the caller had it open before the call.
                If OpenClose = False Then

                    If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                    PD_command_DATA.CommandText = prSql

                    Ae_i = PD_command_DATA.ExecuteNonQuery()
                    PD_connection_DATA.Close()

                Else

                    ' With OpenClose True the connection is neither opened nor closed, so the
                    ' caller must have it open; a closed one raises and goes to L_ERR.
                    PD_command_DATA.CommandText = prSql
                    Return PD_command_DATA.ExecuteNonQuery()


                End If


                '通常　作業分は開いた接続を利用しない？
            Case Is = 1

                If OpenClose = False Then

                    If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()

                    PD_command_WORK.CommandText = prSql

                    Ae_i = PD_command_WORK.ExecuteNonQuery()
                    PD_connection_WORK.Close()

                Else

                    PD_command_WORK.CommandText = prSql
                    Return PD_command_WORK.ExecuteNonQuery()

                End If


            Case Is = 2

                If OpenClose = False Then

                    If PDCONNECTION_HOJYO.State = ConnectionState.Closed Then PDCONNECTION_HOJYO.Open()

                    PDCOMMAND_HOJYO.CommandText = prSql

                    Ae_i = PDCOMMAND_HOJYO.ExecuteNonQuery()
                    PDCONNECTION_HOJYO.Close()

                Else

                    PDCOMMAND_HOJYO.CommandText = prSql
                    Return PDCOMMAND_HOJYO.ExecuteNonQuery()
                End If

            Case Else


                Return -1

        End Select

        Return Ae_i

L_ERR:

        MsgBox(Err.Description, , "楽送")

        '通常閉じる
        If OpenClose = True Then

            ' In the OpenClose True case the connection is left open for the caller, which still
            ' owns it.
            Return Ae_i

        Else

            ' Only a connection that is actually open gets closed, so a failure while opening
            ' leaves nothing to undo.
            Select Case prData

                Case Is = 0

                    If PD_connection_DATA.State = ConnectionState.Open Then PD_connection_DATA.Close()

                Case Is = 1

                    If PD_connection_WORK.State = ConnectionState.Open Then PD_connection_WORK.Close()

                Case Is = 2

                    If PDCONNECTION_HOJYO.State = ConnectionState.Open Then PDCONNECTION_HOJYO.Close()


            End Select

        End If

        Return Ae_i


    End Function

    ''' <summary>
    ''' Runs a query and returns the first column of its first row as text, using the connection
    ''' prData picks, where 3 means PDCONNECTION_POST and its command. An empty string means no row,
    ''' a database NULL (DBNull converts to an empty string) or a failed query; Nothing means an
    ''' unknown selector or an error outside the inner Try, such as a connection that will not open.
    ''' OpenClose behaves as in PF_EXECUTENONQUERY.
    ''' </summary>
    Public Function PF_EXECUTESCALAR(ByVal prSql As String, _
                                       Optional ByVal prData As Byte = 0, _
                                       Optional ByVal OpenClose As Boolean = False) As String


        'prSql.コマンド部
        'prData 0 接続データ　1 作業ファイル 2補助メニュー　3 Post処理　SQL文を実行し単一値のみ返します

        Try

            Select Case prData

                Case Is = 0

                    If OpenClose = False Then

                        If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()
                        PD_command_DATA.CommandText = prSql

                        ' The inner Try keeps a failed query from skipping the Close that follows,
                        ' so a connection opened above is still closed.
                        Try

                            If PD_command_DATA.ExecuteScalar() Is Nothing Then

                                PF_EXECUTESCALAR = ""

                            Else

                                PF_EXECUTESCALAR = PD_command_DATA.ExecuteScalar().ToString

                            End If

                        Catch ex As Exception

                            PF_EXECUTESCALAR = ""

                        End Try

                        PD_connection_DATA.Close()

                    Else

                        PD_command_DATA.CommandText = prSql

                        Try

                            If PD_command_DATA.ExecuteScalar() Is Nothing Then

                                PF_EXECUTESCALAR = ""

                            Else

                                PF_EXECUTESCALAR = PD_command_DATA.ExecuteScalar().ToString

                            End If
                        Catch ex As Exception

                            PF_EXECUTESCALAR = ""

                        End Try

                    End If


                Case Is = 1

                    If OpenClose = False Then

                        If PD_connection_WORK.State = ConnectionState.Closed Then PD_connection_WORK.Open()
                        PD_command_WORK.CommandText = prSql

                        Try

                            If PD_command_WORK.ExecuteScalar() Is Nothing Then

                                PF_EXECUTESCALAR = ""

                            Else

                                PF_EXECUTESCALAR = PD_command_WORK.ExecuteScalar().ToString

                            End If

                        Catch ex As Exception

                            PF_EXECUTESCALAR = ""

                        End Try

                        PD_connection_WORK.Close()

                    Else

                        PD_command_WORK.CommandText = prSql

                        Try

                            If PD_command_WORK.ExecuteScalar() Is Nothing Then

                                PF_EXECUTESCALAR = ""

                            Else

                                PF_EXECUTESCALAR = PD_command_WORK.ExecuteScalar().ToString

                            End If

                        Catch ex As Exception

                            PF_EXECUTESCALAR = ""

                        End Try

                    End If

                Case Is = 2

                    If OpenClose = False Then

                        If PDCONNECTION_HOJYO.State = ConnectionState.Closed Then PDCONNECTION_HOJYO.Open()
                        PDCOMMAND_HOJYO.CommandText = prSql

                        Try

                            If PDCOMMAND_HOJYO.ExecuteScalar() Is Nothing Then

                                PF_EXECUTESCALAR = ""

                            Else

                                PF_EXECUTESCALAR = PDCOMMAND_HOJYO.ExecuteScalar().ToString

                            End If

                        Catch ex As Exception

                            PF_EXECUTESCALAR = ""

                        End Try

                        PDCONNECTION_HOJYO.Close()

                    Else

                        PDCOMMAND_HOJYO.CommandText = prSql

                        Try

                            If PDCOMMAND_HOJYO.ExecuteScalar().ToString Is Nothing Then

                                PF_EXECUTESCALAR = ""

                            Else

                                PF_EXECUTESCALAR = PDCOMMAND_HOJYO.ExecuteScalar().ToString

                            End If

                        Catch ex As Exception

                            PF_EXECUTESCALAR = ""

                        End Try

                    End If

                Case Is = 3

                    If OpenClose = False Then

                        If PDCONNECTION_POST.State = ConnectionState.Closed Then PDCONNECTION_POST.Open()
                        PDCOMMAND_POST.CommandText = prSql

                        Try

                            If PDCOMMAND_POST.ExecuteScalar() Is Nothing Then

                                PF_EXECUTESCALAR = ""

                            Else

                                PF_EXECUTESCALAR = PDCOMMAND_POST.ExecuteScalar().ToString

                            End If

                        Catch ex As Exception

                            PF_EXECUTESCALAR = ""

                        End Try

                        PDCONNECTION_POST.Close()

                    Else

                        PDCOMMAND_POST.CommandText = prSql

                        Try

                            If PDCOMMAND_POST.ExecuteScalar() Is Nothing Then

                                PF_EXECUTESCALAR = ""

                            Else

                                PF_EXECUTESCALAR = PDCOMMAND_POST.ExecuteScalar().ToString

                            End If

                        Catch ex As Exception

                            PF_EXECUTESCALAR = ""

                        End Try

                    End If


                Case Else


                    ' Returning Nothing rather than "" lets a caller tell an unknown selector
                    ' apart from an empty result.
                    PF_EXECUTESCALAR = Nothing

            End Select

        Catch ex As Exception

            ' Reached when an error escapes the inner blocks, for example when Open fails.
            PF_EXECUTESCALAR = Nothing

        End Try


    End Function

    ''' <summary>
    ''' Detects a column by reading it from the row: the indexer throws when the name is not a
    ''' column of the row's table, and that exception becomes False. A Nothing row also gives False;
    ''' the value read is discarded, only whether the read throws matters.
    ''' </summary>
    Public Function PF_FIELDEXISTS(ByVal ActTbl As DataRow, ByVal SachName As String) As Boolean

        Try

            Dim Ab_Name As String = ""

            'エラーで抜けてしまうエグイ処理　フィールド存在チェックできず
            Ab_Name = ActTbl.Item(SachName).ToString

            PF_FIELDEXISTS = True

        Catch ex As Exception

            PF_FIELDEXISTS = False

        End Try

    End Function

    ''' <summary>
    ''' Checks whether the table has a row whose F_No equals the number taken from the field name
    ''' from its sixth character on. "D_No" exits at once with False, and any error, such as a name
    ''' whose tail is not a number, also returns False through L_ERR.
    ''' </summary>
    Public Function PF_DBLFLDBE(ByRef ActTbl As DataTable, ByRef SachFld As String) As Boolean

        'レコードの中にフィールドは存在するか
        'コントロールソースに値が入っているかの
        '２タイプがある

        On Error GoTo L_ERR

        If "D_No" = SachFld Then Exit Function


        Dim Ac_Tbl As New DataTable
        Dim Ae_Def As New DataView

        ' Ac_Tbl is a copy of the caller's table, so the RowFilter and the Dispose calls below
        ' leave the caller's table and its DefaultView as they were.
        Ac_Tbl = ActTbl.Copy()       'データテーブルを選択
        Ae_Def = Ac_Tbl.DefaultView  'ビュー取得

        ' Mid(SachFld, 6) takes the text from the sixth character on: for "FIELD12" it gives "12",
        ' CInt makes 12 and the filter becomes F_No=12. A name shorter than six characters gives
        ' "" and CInt raises, which ends in False.
        With Ae_Def

            'データビューの際の条件
            'MID関数不可

            .RowFilter = "F_No=" & CInt(Mid(SachFld, 6))   '結合ソースの値

            If .Count = 0 Then

                PF_DBLFLDBE = False

            Else

                PF_DBLFLDBE = True

            End If

        End With

        Ae_Def.Dispose()
        Ac_Tbl.Dispose()


' The normal path and any error both fall through this label to End Function; on error the result
' was never set, so it is False.
L_ERR:

    End Function

    ''' <summary>
    ''' Scans the OLE DB providers registered on this machine and returns True when one is named
    ''' exactly "Microsoft.ACE.OLEDB.12.0"; the match is case-sensitive and stops at the first hit.
    ''' </summary>
    Public Function PF_ACEOLEDB() As Boolean

        'Acceso2010だとMicrosoft.ACE.OLEDB.12.0　でないと　テーブル構造コピーで
        'プライマリーキーが正しくセットされない　型ミスマッチとなる

        Using reader = OleDbEnumerator.GetRootEnumerator

            While reader.Read

                ' Column 0 of each root enumerator row holds the provider's SOURCES_NAME.
                If reader.GetString(0) = "Microsoft.ACE.OLEDB.12.0" Then

                    ' Returning inside the Using block still disposes the reader.
                    Return True

                End If

            End While

        End Using

        Return False

    End Function


End Module
