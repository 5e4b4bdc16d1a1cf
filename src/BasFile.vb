'************************************************************************************************
' ファイル処理モジュール
' Class:basFile(VB.NET)
' 
' 作  成  日  : 2011/09/14 - 2011/09/14 Ver 1.0.0.0
'************************************************************************************************
Option Explicit On
Imports System.IO
Imports System.Data
Imports System.Data.OleDb

''' <summary>
''' Holds file and folder helpers for forms, plus three schema-upgrade routines. The upgrade
''' routines do not own their connections or commands: they reuse module-level
''' PD_connection_DATA/PD_command_DATA, PDCONNECTION_HOJYO/PDCOMMAND_HOJYO and
''' PDCONNECTION_POST/PDCOMMAND_POST, and they overwrite each command's CommandText before every
''' statement.
''' </summary>
Module BasFile

    ''' <summary>
    ''' Shows a save dialog that starts in c:\ with the first filter entry selected, and returns the
    ''' chosen full path. It returns Nothing when the user closes or cancels the dialog, so callers
    ''' must test for Nothing before using the result.
    ''' </summary>
    Public Function PF_FILESAVE(ByRef FinFrm As Form, ByRef FinFilter As String, ByRef FinTitle As String, Optional ByRef finFileName As String = Nothing) As String

        Dim StrReturn As String

        ' RestoreDirectory = True makes the dialog put the process's current directory back after
        ' it closes, so later relative paths are not moved to wherever the user browsed.
        Dim oExcelDialog As New SaveFileDialog With {.Title = FinTitle,
                                                     .InitialDirectory = "c:\",
                                                     .Filter = FinFilter,
                                                     .FilterIndex = 1,
                                                     .RestoreDirectory = True
                                                    }
        If oExcelDialog.ShowDialog() = DialogResult.OK Then
            StrReturn = oExcelDialog.FileName
        Else
            ' A cancelled dialog yields Nothing rather than an empty string, and callers rely on
            ' that difference.
            StrReturn = Nothing
        End If


        Return StrReturn

    End Function

    ''' <summary>
    ''' Lets the user pick an existing folder, starting at StrPath, and returns the selected path.
    ''' It returns Nothing if the dialog is cancelled.
    ''' </summary>
    Public Function PF_GETFOLDERNAME(ByVal StrPath As String) As String

        Dim strReturm As String

        ' In Visual Basic, comparing with "" is also True for Nothing, so both an empty and a
        ' Nothing argument start the browser at C:\.
        If StrPath = "" Then StrPath = "C:\"

        'フォルダブラウザーダイアログ 
        Dim objExDialog_Forder As New System.Windows.Forms.FolderBrowserDialog

        '「新しいフォルダ」ボタンを表示しない 
        objExDialog_Forder.ShowNewFolderButton = False
        '説明の設定 
        objExDialog_Forder.Description = "下記から希望のプログラムのフォルダを選択して下さい。"
        'フォルダー名を初期で選択する状態になる 
        objExDialog_Forder.SelectedPath = StrPath

        If objExDialog_Forder.ShowDialog = DialogResult.OK Then
            '選択したフォルダ名を返す
            strReturm = objExDialog_Forder.SelectedPath
        Else
            ' As in PF_FILESAVE, a cancel returns Nothing, not an empty string.
            strReturm = Nothing
        End If

        Return strReturm

    End Function

    ''' <summary>
    ''' File.Exists returns False instead of throwing for a null, empty or malformed path and for a
    ''' path the caller cannot read. False here therefore does not prove the file is absent.
    ''' </summary>
    Public Function PF_FILEEXISTS(ByVal PrmFilePath As String) As Boolean

        Return IO.File.Exists(PrmFilePath)

    End Function

    ''' <summary>
    ''' Deletes one file, either permanently or to the recycle bin when SRecycle is True. It returns
    ''' False if any exception escapes the delete, including a missing file or a locked file.
    ''' </summary>
    Public Function PF_FILEDELETE(ByVal SFileName As String, Optional SRecycle As Boolean = False) As Boolean
        Try
            If SRecycle Then
                ' OnlyErrorDialogs can show an error dialog to the user before the call returns.
                ' UICancelOption.DoNothing means a user cancel raises no exception, so that case
                ' still returns True.
                My.Computer.FileSystem.DeleteFile(SFileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                                                  Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin,
                                                  Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
            Else
                My.Computer.FileSystem.DeleteFile(SFileName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                                                  Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently,
                                                  Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
            End If
            ' True means only that no exception was thrown, not that the file is confirmed gone.
            Return True
        Catch ex As Exception
            Return False
        End Try
        
    End Function
    ''' <summary>
    ''' Like PF_FILEEXISTS, Directory.Exists gives False rather than an exception for bad or
    ''' inaccessible paths.
    ''' </summary>
    Public Function PF_FOLDEREXISTS(ByVal PrmFolderPath As String) As Boolean

        Return IO.Directory.Exists(PrmFolderPath)

    End Function

    ''' <summary>
    ''' Brings the main data database schema up to the current layout through a series of
    ''' version-guarded blocks, each applied when the stored VERSION_INFO is below that block's
    ''' number. The blocks run in ascending order in one call, so later blocks can depend on columns
    ''' added by earlier ones. The connection is opened when needed and left open on exit.
    ''' </summary>
    Public Sub PS_VERUP()
        Dim sVer As String
        Dim oTable As DataTable
        Dim oAdapter As OleDbDataAdapter
        Dim blResult As Boolean
        Dim i, n, k As Integer
        Dim oSchema As DataTable
        Dim strSqlAlter, strTableName As String
        Dim strColumnName As String
        Dim strPrefix, strFolder, strFile As String
        Dim iFormNo, iSettingNo As Integer
        Dim nBackCols As Integer
        Dim oPrnAdapter As OleDbDataAdapter
        Dim oBuilder As OleDbCommandBuilder
        Dim oPrnTable As DataTable
        Dim bytData() As Byte

        ' PD_SQLWORK gets the same text as the command, so the shared work string reflects the
        ' last query issued.
        PD_SQLWORK = "select VERSION_INFO From SSSetting"
        PD_command_DATA.CommandText = "select VERSION_INFO From SSSetting"
        ' If VERSION_INFO is Null, ExecuteScalar gives DBNull, whose ToString is an empty string.
        ' That case is mapped to "0" below, so every block runs.
        sVer = PD_command_DATA.ExecuteScalar.ToString
        If sVer = "" Then
            sVer = "0"
        End If

#Region " 100.0069アップデート"
        ' Each block compares the parsed number against its own threshold. For example, a stored
        ' "100.0081" skips this block and the 100.0081 block, because the comparison is strict,
        ' and runs 100.0089 onward. Blocks up to 101.0226 never write VERSION_INFO themselves;
        ' they are skipped on the next run only because a later block in the same run raises the
        ' stored number.
        If Double.Parse(sVer) < 100.0069 Then
            ' Each block opens the connection only if it is closed, so the blocks stay independent
            ' of one another's connection state.
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ' PPImg acts as the marker for the ImgTransparent migration. Once the base table has
            ' the column, the whole schema scan is skipped.
            If Not PF_TABLE_FIELDCHECK("PPImg", "ImgTransparent", 0, Nothing) Then
                oSchema = PD_connection_DATA.GetSchema("Tables")
                ' GetSchema("Tables") returns one row per table with a TABLE_NAME column. Looping
                ' to Count - 1 covers every row, and an empty schema gives n = -1, so the loop
                ' does nothing.
                n = oSchema.Rows.Count - 1
                strSqlAlter = "Alter Table {0} Add Column ImgTransparent Bit Default 0"
                For i = 0 To n
                    strTableName = oSchema.Rows(i).Item("TABLE_NAME").ToString
                    ' Matching on the first five characters also catches numbered copies of the
                    ' image tables. For example, "PLImg12" gives "PLImg" and is altered, while
                    ' "PPImage" gives "PPIma" and is not.
                    Select Case Left(strTableName, 5)
                        Case "PPImg", "PLImg"
                            ' Each table is checked again because only PPImg was tested above;
                            ' copies may already have the column. Any ALTER failure is swallowed
                            ' so one bad table does not stop the rest.
                            If Not PF_TABLE_FIELDCHECK(strTableName, "ImgTransparent", 0, Nothing) Then
                                Try
                                    PD_command_DATA.CommandText = String.Format(strSqlAlter, strTableName)
                                    PD_command_DATA.ExecuteNonQuery()
                                Catch ex As Exception

                                End Try
                            End If
                    End Select
                Next
                oSchema.Dispose()
            End If

            ' Adds the OrderBy column only when it is absent. Without this check, a rerun of the
            ' block would try to add the column a second time.
            If Not PF_TABLE_FIELDCHECK("UserCondition", "OrderBy", 0, Nothing) Then
                PD_command_DATA.CommandText = "ALTER TABLE UserCondition ADD COLUMN OrderBy Nvarchar(255) Null"
                PD_command_DATA.ExecuteNonQueryAsync()
            End If

            ' NextPrintNo acts as the marker for this whole block. The steps must stay in order:
            ' add the new columns, copy hNextCk and hNextNo into them, then drop the old columns.
            ' Dropping first would lose the values. The copy runs synchronously, so a failed copy
            ' leaves PS_VERUP with its error before the old columns are dropped.
            If Not PF_TABLE_FIELDCHECK("PLTable", "NextPrintNo", 0, Nothing) Then
                PD_command_DATA.CommandText = "ALTER TABLE PLTable ADD COLUMN NextPrintNo INTEGER DEFAULT 0"
                PD_command_DATA.ExecuteNonQueryAsync()
                PD_command_DATA.CommandText = "ALTER TABLE PLTable ADD COLUMN NextPrintCheck Bit DEFAULT 0"
                PD_command_DATA.ExecuteNonQueryAsync()
                PD_command_DATA.CommandText = "ALTER TABLE PLTable ADD COLUMN UpdateName NVARCHAR(50) NULL"
                PD_command_DATA.ExecuteNonQueryAsync()
                PD_command_DATA.CommandText = "UPDATE PLTable SET PLTable.NextPrintCheck = [hNextCk], PLTable.NextPrintNo = [hNextNo];"
                PD_command_DATA.ExecuteNonQuery()
                PD_command_DATA.CommandText = "ALTER TABLE PLTable Drop COLUMN hNextCk"
                PD_command_DATA.ExecuteNonQueryAsync()
                PD_command_DATA.CommandText = "ALTER TABLE PLTable Drop COLUMN hNextNo"
                PD_command_DATA.ExecuteNonQueryAsync()
                PD_command_DATA.CommandText = "ALTER TABLE PLTable Drop COLUMN hRecNam"
                PD_command_DATA.ExecuteNonQueryAsync()
            End If

            ' These default changes have no presence check. They run every time this block runs,
            ' and only rows inserted afterwards get -1; existing Group values are untouched.
            PD_command_DATA.CommandText = "ALTER TABLE PLTable Alter Group1Item Set DEFAULT -1"
            PD_command_DATA.ExecuteNonQueryAsync()
            PD_command_DATA.CommandText = "ALTER TABLE PLTable Alter Group2Item Set DEFAULT -1"
            PD_command_DATA.ExecuteNonQueryAsync()
            PD_command_DATA.CommandText = "ALTER TABLE PLTable Alter Group3Item Set DEFAULT -1"
            PD_command_DATA.ExecuteNonQueryAsync()
            PD_command_DATA.CommandText = "ALTER TABLE PLTable Alter Group4Item Set DEFAULT -1"
            PD_command_DATA.ExecuteNonQueryAsync()
            PD_command_DATA.CommandText = "ALTER TABLE PLTable Alter Group5Item Set DEFAULT -1"
            PD_command_DATA.ExecuteNonQueryAsync()

            If Not PF_TABLE_FIELDCHECK("SWInOut", "InOutBlankLine", 0, Nothing) Then
                PD_command_DATA.CommandText = "ALTER TABLE SWInOut ADD COLUMN InOutBlankLine BIT DEFAULT 0"
                PD_command_DATA.ExecuteNonQueryAsync()
            End If

            ' The identity column must exist before the primary key constraint that names it. The
            ' constraint is also named AutoNo, so the two statements must stay in this order.
            If Not PF_TABLE_FIELDCHECK("SSSetting", "AutoNo", 0, Nothing) Then
                PD_command_DATA.CommandText = "ALTER TABLE SSSetting ADD COLUMN AutoNo INTEGER IDENTITY(1,1)"
                PD_command_DATA.ExecuteNonQueryAsync()
                PD_command_DATA.CommandText = "ALTER TABLE SSSetting ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                PD_command_DATA.ExecuteNonQueryAsync()
            End If

            'プリンタ設定ファイルをデータベースへ取り込む
            If Not PF_TABLE_FIELDCHECK("PPPrinter", "DriverData", 0, Nothing) Then
                ' PPPrinter's missing DriverData column is the trigger. PLPrinter gets the same
                ' column inside a Try, so an existing column or missing table there does not abort
                ' the import.
                PD_command_DATA.CommandText = "Alter Table PPPrinter Add Column DriverData LONGBINARY Null"
                PD_command_DATA.ExecuteNonQueryAsync()
                Try
                    PD_command_DATA.CommandText = "Alter Table PLPrinter Add Column DriverData LONGBINARY Null"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                ' Builds the per-database folder for the printer-setting files from the data
                ' folder, the fixed subfolder constant and the database name, ending with a
                ' backslash.
                strFolder = PD_SYSTEM_SETTING.sDataFolder & CN_PRINTERSETTING_FOLDER & PD_SYSTEM_SETTING.sMdbName & "\"
                ' With no settings folder, this Return leaves PS_VERUP altogether, so none of the
                ' later version blocks run in this call.
                If Not PF_FOLDEREXISTS(strFolder) Then Return

                strTableName = "PPPrinter"
                strPrefix = CN_PRINTERSETTING_FILE_FORM
                PD_SQLWORK = "SELECT * FROM " & strTableName
                ' The OleDbCommandBuilder generates the UPDATE used by Update below. It can only
                ' do so when the selected table exposes a primary key, because rows are matched
                ' back by key.
                oPrnAdapter = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                oBuilder = New OleDbCommandBuilder(oPrnAdapter)
                oPrnTable = New DataTable
                oPrnAdapter.Fill(oPrnTable)
                If oPrnTable.Rows.Count > 0 Then
                    n = oPrnTable.Rows.Count - 1
                    For i = 0 To n
                        ' DirectCast needs the cell to hold a boxed Integer. A Null PFormNo or
                        ' SettingNo (DBNull) or a column of another numeric type throws
                        ' InvalidCastException here.
                        iFormNo = DirectCast(oPrnTable.Rows(i).Item("PFormNo"), Integer)
                        iSettingNo = DirectCast(oPrnTable.Rows(i).Item("SettingNo"), Integer)
                        ' The file name is the prefix, then the form number formatted with one
                        ' constant, then the setting number formatted with another, then ".dat". A
                        ' row with no matching file keeps its DriverData unchanged.
                        strFile = Path.Combine(strFolder, strPrefix & iFormNo.ToString(CN_NODIGIT_IMAGETABLE) & iSettingNo.ToString(CN_NODIGIT_PRINTERSETTING) & ".dat")
                        If File.Exists(strFile) Then
                            Using oStream As New FileStream(strFile, FileMode.Open, FileAccess.Read)
                                ' New Byte(upper) allocates upper + 1 elements, so Length - 1
                                ' gives exactly Length bytes. An empty file gives New Byte(-1),
                                ' which is a zero-length array.
                                bytData = New Byte(CInt(oStream.Length - 1)) {}
                                oStream.Read(bytData, 0, CInt(oStream.Length))
                                oStream.Close()
                                ' Assigning the array marks the row Modified. Only modified rows
                                ' are sent by the Update that follows.
                                oPrnTable.Rows(i).Item("DriverData") = bytData
                            End Using
                        End If
                    Next
                End If
                ' Writes the changed PPPrinter rows back before the adapter, builder and table
                ' variables are reused for PLPrinter.
                oPrnAdapter.Update(oPrnTable)

                ' Repeats the same import for PLPrinter, using the list prefix in place of the
                ' form prefix. The file names and folder are otherwise built the same way.
                strTableName = "PLPrinter"
                strPrefix = CN_PRINTERSETTING_FILE_LIST
                PD_SQLWORK = "SELECT * FROM " & strTableName
                oPrnAdapter = New OleDbDataAdapter(PD_SQLWORK, PD_connection_DATA)
                oBuilder = New OleDbCommandBuilder(oPrnAdapter)
                oPrnTable = New DataTable
                oPrnAdapter.Fill(oPrnTable)
                If oPrnTable.Rows.Count > 0 Then
                    n = oPrnTable.Rows.Count - 1
                    For i = 0 To n
                        iFormNo = DirectCast(oPrnTable.Rows(i).Item("PFormNo"), Integer)
                        iSettingNo = DirectCast(oPrnTable.Rows(i).Item("SettingNo"), Integer)
                        strFile = Path.Combine(strFolder, strPrefix & iFormNo.ToString(CN_NODIGIT_IMAGETABLE) & iSettingNo.ToString(CN_NODIGIT_PRINTERSETTING) & ".dat")
                        If File.Exists(strFile) Then
                            Using oStream As New FileStream(strFile, FileMode.Open, FileAccess.Read)
                                bytData = New Byte(CInt(oStream.Length - 1)) {}
                                oStream.Read(bytData, 0, CInt(oStream.Length))
                                oStream.Close()
                                oPrnTable.Rows(i).Item("DriverData") = bytData
                            End Using
                        End If
                    Next
                End If
                oPrnAdapter.Update(oPrnTable)
                oPrnTable.Dispose()
                oBuilder.Dispose()
                oPrnAdapter.Dispose()
            End If

            ' Unlike the ImgTransparent scan, each matching table is altered without its own
            ' presence check. A table that already has ImgLock just fails inside the Try.
            If Not PF_TABLE_FIELDCHECK("PPImg", "ImgLock", 0, Nothing) Then
                oSchema = PD_connection_DATA.GetSchema("Tables")
                n = oSchema.Rows.Count - 1
                strSqlAlter = "Alter Table {0} Add Column ImgLock Bit Default 0"
                For i = 0 To n
                    strTableName = oSchema.Rows(i).Item("TABLE_NAME").ToString
                    Select Case Left(strTableName, 5)
                        Case "PPImg", "PLImg"
                            Try
                                PD_command_DATA.CommandText = String.Format(strSqlAlter, strTableName)
                                PD_command_DATA.ExecuteNonQuery()
                            Catch ex As Exception

                            End Try
                    End Select
                Next
                oSchema.Dispose()
            End If

            ' Fill loads the whole table so the column's .NET type can be read. A CtlType that
            ' already maps to Int32 (Integer) skips the ALTER.
            If PF_TABLEEXISTS("SMCARDFORM", 0, Nothing, True) Then
                oAdapter = New OleDbDataAdapter("Select * From SMCARDFORM", PD_connection_DATA)
                oTable = New DataTable
                oAdapter.Fill(oTable)
                If oTable.Columns("CtlType").DataType.Name = "Int32" Then
                    blResult = True
                Else
                    blResult = False
                End If
                oTable.Dispose()
                ' The adapter and table are disposed before the ALTER runs.
                oAdapter.Dispose()
                '--------------------------
                If blResult = False Then
                    Try
                        PD_command_DATA.CommandText = "Alter Table SMCARDFORM Alter Column CtlType Integer Default 0"
                        PD_command_DATA.ExecuteNonQuery()
                        '--------------------------
                    Catch ex2 As Exception

                    End Try
                End If
            End If

            'Update_No
            Try
                ' DYData is altered without an existence check. Any exception in this group is
                ' caught, and Err.Clear also resets the legacy Err object.
                If Not PF_TABLE_FIELDCHECK("DYData", "Update_No", 0, Nothing) Then
                    PD_command_DATA.CommandText = "Alter Table DYData Add Column Update_No Integer Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                End If
                ' DYDataLines is checked for existence first, so a database without that table
                ' skips its column.
                If PF_TABLEEXISTS("DYDataLines", 0, Nothing, True) Then
                    If Not PF_TABLE_FIELDCHECK("DYDataLines", "Update_No", 0, Nothing) Then
                        PD_command_DATA.CommandText = "Alter Table DYDataLines Add Column Update_No Integer Default 0"
                        PD_command_DATA.ExecuteNonQueryAsync()
                    End If
                End If

            Catch ex As Exception
                Err.Clear()
            End Try
        End If
#End Region

#Region " 100.0081アップデート"
        ' Converts the band height columns of PLTable to Single. All fifteen statements share one
        ' Try.
        If Double.Parse(sVer) < 100.0081 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            If PF_TABLEEXISTS("PLTable", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column AllHead Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column AllFoot Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column PageHead Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column PageFoot Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column Group1Head Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column Group1Foot Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column Group2Head Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column Group2Foot Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column Group3Head Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column Group3Foot Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column Group4Head Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column Group4Foot Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column Group5Head Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column Group5Foot Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    PD_command_DATA.CommandText = "Alter Table PLTable Alter Column Details Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()

                Catch ex As Exception

                End Try
            End If
        End If
#End Region

#Region " 100.0089アップデート"
        If Double.Parse(sVer) < 100.0089 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ' PPPrinter and PLPrinter are handled in separate Try blocks, so a failure on one does
            ' not skip the other.
            If PF_TABLEEXISTS("PPPrinter", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table PPPrinter Alter Column margintop Single Default 0"
                    PD_command_DATA.ExecuteNonQuery()


                Catch ex As Exception

                End Try
            End If
            If PF_TABLEEXISTS("PLPrinter", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table PLPrinter Alter Column margintop Single Default 0"
                    PD_command_DATA.ExecuteNonQuery()


                Catch ex As Exception

                End Try
            End If
        End If
#End Region

#Region " 100.0093アップデート"
        If Double.Parse(sVer) < 100.0093 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ' Each of PPTable and PLTable gets the Required column only if the table exists. A
            ' column that already exists makes the ADD fail silently.
            If PF_TABLEEXISTS("PPTable", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table PPTable ADD Column Required NVARCHAR(250) NULL"
                    PD_command_DATA.ExecuteNonQuery()


                Catch ex As Exception

                End Try
            End If
            If PF_TABLEEXISTS("PLTable", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table PLTable add Column  Required NVARCHAR(250) NULL"
                    PD_command_DATA.ExecuteNonQuery()


                Catch ex As Exception

                End Try
            End If
        End If
#End Region

#Region " 100.0094アップデート"
        If Double.Parse(sVer) < 100.0094 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ' Adds F_Simplicity to SMMask only when that table exists.
            If PF_TABLEEXISTS("SMMask", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table SMMask ADD Column F_Simplicity NVARCHAR(10) NULL"
                    PD_command_DATA.ExecuteNonQuery()


                Catch ex As Exception

                End Try
            End If
        End If
#End Region

#Region " 101.0203アップデート"
        If Double.Parse(sVer) < 101.0203 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ' Adds the Invisible flag to PPTable and PLTable, each guarded by its own existence
            ' check and Try.
            If PF_TABLEEXISTS("PPTable", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table PPTable ADD Column Invisible bit  Default 0"
                    PD_command_DATA.ExecuteNonQuery()


                Catch ex As Exception

                End Try
            End If
            If PF_TABLEEXISTS("PLTable", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table PLTable ADD Column Invisible bit  Default 0"
                    PD_command_DATA.ExecuteNonQuery()

                Catch ex As Exception

                End Try
            End If
        End If
#End Region

#Region " 101.0206アップデート"
        If Double.Parse(sVer) < 101.0206 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ' No table check here. Each ADD sits in its own Try, so a missing SWInOut or an
            ' existing column only skips that one statement.
            Try
                PD_command_DATA.CommandText = "ALTER TABLE SWInOut ADD COLUMN InOutSpaceCut BIT DEFAULT 0"
                PD_command_DATA.ExecuteNonQuery()

            Catch ex As Exception

            End Try


            Try
                PD_command_DATA.CommandText = "ALTER TABLE SWInOut ADD COLUMN InOutDigitCut BIT DEFAULT 0"
                PD_command_DATA.ExecuteNonQuery()

            Catch ex As Exception

            End Try
        End If
#End Region

#Region " 101.0207アップデート"
        If Double.Parse(sVer) < 101.0207 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ' Adds InOutFieldCut to SWInOut on the same pattern, with its own Try and no table
            ' check.
            Try
                PD_command_DATA.CommandText = "ALTER TABLE SWInOut ADD COLUMN InOutFieldCut BIT DEFAULT 0"
                PD_command_DATA.ExecuteNonQuery()

            Catch ex As Exception

            End Try
        End If
#End Region

#Region " 101.0210アップデート"
        ' 101.021 is the same Double as the region's 101.0210, because the trailing zero does not
        ' change the value.
        If Double.Parse(sVer) < 101.021 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ' Runs the same four steps on PPImg (k = 0) and then PLImg (k = 1). Only the two base
            ' tables are rebuilt this way; numbered copies get only the type changes below.
            For k = 0 To 1
                If k = 0 Then
                    strTableName = "PPImg"
                Else
                    strTableName = "PLImg"
                End If
                Try
                    ' Dropping ImgTransparent and adding it again after AutoNo places it after the
                    ' new key column. Any values it held are discarded.
                    PD_command_DATA.CommandText = "Alter Table " & strTableName & " Drop Column ImgTransparent"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                Try
                    ' The identity column must be added before the constraint that names it. Each
                    ' step has its own Try, so a rerun where AutoNo already exists continues to
                    ' the next step.
                    PD_command_DATA.CommandText = "ALTER TABLE " & strTableName & " ADD COLUMN AutoNo INTEGER IDENTITY(1,1)"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                Try
                    PD_command_DATA.CommandText = "ALTER TABLE " & strTableName & " ADD CONSTRAINT AutoNo PRIMARY KEY(AutoNo)"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                Try
                    PD_command_DATA.CommandText = "Alter Table " & strTableName & " ADD Column ImgTransparent bit  Default 0"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            Next

            ' Changes the numeric types of image layout columns in every table whose name starts
            ' with PPImg or PLImg. Each column has its own Try, so one failing ALTER does not skip
            ' the others.
            oSchema = PD_connection_DATA.GetSchema("Tables")
            n = oSchema.Rows.Count - 1
            For i = 0 To n
                strTableName = oSchema.Rows(i).Item("TABLE_NAME").ToString
                Select Case Left(strTableName, 5)
                    Case "PPImg", "PLImg"
                        Try
                            PD_command_DATA.CommandText = "Alter Table " & strTableName & " Alter Column ImgFontSize Single Default 0"
                            PD_command_DATA.ExecuteNonQuery()
                        Catch ex As Exception

                        End Try
                        Try
                            PD_command_DATA.CommandText = "Alter Table " & strTableName & " Alter Column ImgLine Integer Default 0"
                            PD_command_DATA.ExecuteNonQuery()
                        Catch ex As Exception

                        End Try
                        Try
                            PD_command_DATA.CommandText = "Alter Table " & strTableName & " Alter Column ImgBarElementWidth Single Default 0"
                            PD_command_DATA.ExecuteNonQuery()
                        Catch ex As Exception

                        End Try
                        Try
                            PD_command_DATA.CommandText = "Alter Table " & strTableName & " Alter Column ImgBarWidth Single Default 0"
                            PD_command_DATA.ExecuteNonQuery()
                        Catch ex As Exception

                        End Try
                        Try
                            PD_command_DATA.CommandText = "Alter Table " & strTableName & " Alter Column ImgBarCharGap Single Default 0"
                            PD_command_DATA.ExecuteNonQuery()
                        Catch ex As Exception

                        End Try
                End Select

            Next
            oSchema.Dispose()
        End If
#End Region

#Region " 101.0217アップデート"
        If Double.Parse(sVer) < 101.0217 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            For k = 0 To 1
                If k = 0 Then
                    strTableName = "PPTable"
                Else
                    strTableName = "PLTable"
                End If
                Try
                    ' LinkageSetting and OutputPrinter are added to both PPTable and PLTable. Each
                    ' statement has its own Try, so an existing column does not stop the rest.
                    PD_command_DATA.CommandText = "Alter Table " & strTableName & " Add Column LinkageSetting Long Default 0"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                Try
                    PD_command_DATA.CommandText = "ALTER TABLE " & strTableName & " ADD Column OutputPrinter Bit Default 1"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                Try
                    ' Sets every existing row explicitly instead of relying on the new column
                    ' defaults: LinkageSetting becomes 0 and OutputPrinter becomes True.
                    PD_command_DATA.CommandText = "Update " & strTableName & " Set LinkageSetting = 0, OutputPrinter = True"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                Try
                    ' Chr(34) wraps the default value in double quotes, which Jet SQL accepts as a
                    ' string literal.
                    PD_command_DATA.CommandText = "ALTER TABLE " & strTableName & " ALTER Class SET DEFAULT " & Chr(34) & "1234567890" & Chr(34)
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                Try
                    ' Fills only rows whose Class is Null with the same value as the new default.
                    ' Rows that already have a Class keep it.
                    PD_command_DATA.CommandText = "Update " & strTableName & " Set Class = 1234567890 Where IsNull(Class)"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            Next

            ' Builds the CREATE statement for the linkage header table in the shared work string.
            ' If the table already exists, the CREATE fails inside the Try and the existing table
            ' is kept.
            PD_SQLWORK = "CREATE TABLE SWDataLinkage ( ID  INTEGER IDENTITY(1,1) PRIMARY KEY, "
            PD_SQLWORK &= "LinkageNo Long Null Default 0, "
            PD_SQLWORK &= "LinkageName NvarChar(255) Null, "
            PD_SQLWORK &= "LinkagePath NvarChar(255) Null, "
            PD_SQLWORK &= "LinkageTimeStamp Byte Null Default 0, "
            PD_SQLWORK &= "LinkageType Byte Null Default 0, "
            PD_SQLWORK &= "LinkageFieldDelimiter Byte Null Default 0, "
            PD_SQLWORK &= "LinkageTextDelimiter Byte Null Default 0, "
            PD_SQLWORK &= "LinkageHeader Byte Null Default 0, "
            PD_SQLWORK &= "LinkageWriting Byte Null Default 0, "
            PD_SQLWORK &= "LinkageComment NvarChar(255) Null, "
            PD_SQLWORK &= "LinkageCode Byte Null Default 0)"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception

            End Try

            ' Creates the linkage field table on the same pattern. It shares the LinkageNo column
            ' with SWDataLinkage.
            PD_SQLWORK = "CREATE TABLE SWDataLinkageField ( ID  INTEGER IDENTITY(1,1) PRIMARY KEY, "
            PD_SQLWORK &= "LinkageNo Long Null Default 0, "
            PD_SQLWORK &= "LinkageOrder Long Null Default 0, "
            PD_SQLWORK &= "LinkageField NvarChar(255) Null, "
            PD_SQLWORK &= "LinkageCharacter Byte Null Default 1, "
            PD_SQLWORK &= "LinkageFullHalf Byte Null Default 0, "
            PD_SQLWORK &= "LinkageDigit Long Null Default 0, "
            PD_SQLWORK &= "LinkageType Byte Null Default 0, "
            PD_SQLWORK &= "LinkageValue NvarChar(255) Null)"
            Try
                PD_command_DATA.CommandText = PD_SQLWORK
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception

            End Try
        End If
#End Region

#Region " 101.0220アップデート"
        If Double.Parse(sVer) < 101.022 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            Try
                ' Adds LinkageAlertTime and LinkageTimeStampField to the SWDataLinkage table
                ' created in the previous block. That table must exist before these ALTERs can
                ' succeed.
                PD_command_DATA.CommandText = "Alter TABLE SWDataLinkage Add Column LinkageAlertTime Single Default 0"
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception

            End Try
            Try
                PD_command_DATA.CommandText = "Alter TABLE SWDataLinkage Add Column LinkageTimeStampField Long Default -1"
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception

            End Try
            Try
                ' Overwrites these two columns in every row, giving -1 for the timestamp field and
                ' 0 for the alert time, whenever this block runs.
                PD_command_DATA.CommandText = "Update SWDataLinkage Set LinkageTimeStampField = -1, LinkageAlertTime = 0"
                PD_command_DATA.ExecuteNonQuery()
            Catch ex As Exception

            End Try
        End If
#End Region

#Region " 101.0226アップデート"
        If Double.Parse(sVer) < 101.0226 Then
            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ''追加かどうかは分かれないので追加する
            If PF_TABLEEXISTS("SWDropSetting", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table SWDropSetting Add Column PostalNormal Bit Default 0"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If

            'WarifuImageの列数がPPImgと異なる場合、データベース同士マージする
            If PF_TABLEEXISTS("WarifuImage", 2, Nothing, False) Then
                ' Reads PPImg from the main database only to count its columns. n is taken before
                ' oTable is replaced by the WarifuImage table.
                oAdapter = New OleDbDataAdapter("Select * From PPImg", PD_connection_DATA)
                oTable = New DataTable
                oAdapter.Fill(oTable)
                n = oTable.Columns.Count
                ' WarifuImage lives in the database on PDCONNECTION_HOJYO. Fill opens and closes a
                ' closed connection by itself, which is why the connection is opened explicitly
                ' before the ExecuteNonQuery calls below.
                oAdapter = New OleDbDataAdapter("Select * From WarifuImage", PDCONNECTION_HOJYO)
                oTable = New DataTable
                oAdapter.Fill(oTable)
                nBackCols = oTable.Columns.Count
                ' strTableName is reused here to hold a comma-separated column list. For columns
                ' AutoNo, ImgNo, ImgX and Lengs it becomes "ImgNo, ImgX", because AutoNo and Lengs
                ' are left out.
                strTableName = ""
                k = oTable.Columns.Count - 1
                For i = 0 To k
                    strColumnName = oTable.Columns(i).ColumnName
                    Select Case strColumnName
                        Case "AutoNo", "Lengs"
                            'nothing
                        Case Else
                            If "" <> strTableName Then
                                strTableName &= ", "
                            End If
                            strTableName &= oTable.Columns(i).ColumnName
                    End Select
                Next
                oTable.Dispose()
                oAdapter.Dispose()
                ' A merge happens only when the two column counts differ. Equal counts leave
                ' WarifuImage as it is, even if the column names differ.
                If n <> nBackCols Then
                    'データベース同士マージする
                    If PDCONNECTION_HOJYO.State = ConnectionState.Closed Then PDCONNECTION_HOJYO.Open()
                    ' The order is required. The old rows are saved to WarifuImage_Back before the
                    ' drop, and the backup is dropped only after its rows have been inserted;
                    ' reordering these steps would lose the data.
                    PDCOMMAND_HOJYO.CommandText = "Select * Into WarifuImage_Back From WarifuImage"
                    PDCOMMAND_HOJYO.ExecuteNonQuery()
                    PDCOMMAND_HOJYO.CommandText = "Drop Table WarifuImage"
                    PDCOMMAND_HOJYO.ExecuteNonQuery()
                    ' The bracketed [path.mdb].[PPImg] form reads PPImg straight from the main
                    ' database file. SELECT INTO creates WarifuImage with PPImg's columns and also
                    ' copies PPImg's rows.
                    PDCOMMAND_HOJYO.CommandText = "Select * Into WarifuImage From [" & PD_SYSTEM_SETTING.sDataFolder & PD_SYSTEM_SETTING.sMdbName & ".mdb].[PPImg]"
                    PDCOMMAND_HOJYO.ExecuteNonQuery()
                    ' Copies the saved rows back using only the listed columns. Every name in the
                    ' list must exist in the new structure, or the insert fails.
                    PDCOMMAND_HOJYO.CommandText = "Insert Into WarifuImage (" & strTableName & ") Select " & strTableName & " From WarifuImage_Back"
                    PDCOMMAND_HOJYO.ExecuteNonQuery()
                    ' Rows copied from the backup may lack a value for ImgBarType. This sets those
                    ' Null values to 0.
                    PDCOMMAND_HOJYO.CommandText = "Update WarifuImage Set ImgBarType = 0 Where ImgBarType Is Null"
                    PDCOMMAND_HOJYO.ExecuteNonQuery()
                    PDCOMMAND_HOJYO.CommandText = "Drop Table WarifuImage_Back"
                    PDCOMMAND_HOJYO.ExecuteNonQuery()
                    If PDCONNECTION_HOJYO.State = ConnectionState.Open Then PDCONNECTION_HOJYO.Close()
                End If
            End If
        End If
#End Region

#Region " 101.0237アップデート"
        If Double.Parse(sVer) < 101.0237 Then


            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ''追加かどうかは分かれないので追加する
            If PF_TABLEEXISTS("SWInOut", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table SWInOut Add Column InOutNotQuotation Bit Default 0"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If

            'バージョン更新
            PD_command_DATA.CommandText = "Update SSSetting Set VERSION_INFO=101.0237"
            PD_command_DATA.ExecuteNonQueryAsync()

        End If
#End Region

#Region " 101.0245アップデート"
        If Double.Parse(sVer) < 101.0245 Then


            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ''追加かどうかは分かれないので追加する
            If PF_TABLEEXISTS("SWInOut", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table SWInOut Add Column InOutPrintNoZeroPad  NvarChar(2) ''"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If

            'バージョン更新
            PD_command_DATA.CommandText = "Update SSSetting Set VERSION_INFO=101.0245"
            PD_command_DATA.ExecuteNonQueryAsync()

        End If
#End Region

#Region " 101.0246アップデート"
        If Double.Parse(sVer) < 101.0246 Then


            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ''追加かどうかは分かれないので追加する
            If PF_TABLEEXISTS("SWInOut", 0, Nothing, True) Then
                Try
                    PD_command_DATA.CommandText = "Alter Table SWInOut Add Column InOutFileType  NvarChar(5) ''"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                Try
                    ' The four new SWInOut columns are added before the UPDATE below, which writes
                    ' all four of them.
                    PD_command_DATA.CommandText = "Alter Table SWInOut Add Column InOutKugiriMoji  NvarChar(5) ''"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                Try
                    PD_command_DATA.CommandText = "Alter Table SWInOut Add Column InOutQuotation  NvarChar(10) ''"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
                Try
                    PD_command_DATA.CommandText = "Alter Table SWInOut Add Column InOutEncode NvarChar(10) ''"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                ' Derives the new columns from the old InOutType value. TextCsv gives Text, ","
                ' and Shift-JIS; TextTab gives Text, Tab and Unicode; Excel gives Excel with empty
                ' separator and encoding. InOutNotQuotation = -1 (Jet True) gives Nothing, and
                ' otherwise a double quote. This needs the column added in 101.0237.
                PD_SQLWORK = "Update SWInOut Set  InoutFileType=IIf(InOutType ='Excel', 'Excel', 'Text'),InOutKugiriMoji=IIf(InOutType ='Excel', '', IIf(InOutType ='TextCsv', ',', 'Tab')),InOutQuotation=IIf(InOutNotQuotation =-1, 'Nothing', '" & Chr(34) & "'),InOutEncode=IIf(InOutType ='Excel', '', IIf(InOutType ='TextTab', 'Unicode', 'Shift-JIS'))"
                Try
                    PD_command_DATA.CommandText = PD_SQLWORK
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try
            End If

            'バージョン更新
            PD_command_DATA.CommandText = "Update SSSetting Set VERSION_INFO=101.0246"
            PD_command_DATA.ExecuteNonQueryAsync()

        End If
#End Region

#Region " 101.0248アップデート"
        If Double.Parse(sVer) < 101.0248 Then


            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ''追加かどうかは分かれないので追加する
            If PF_TABLEEXISTS("PLPrinter", 0, Nothing, True) Then

                Try
                    ' Converts the PLPrinter label size and spacing columns to Single. All four
                    ' statements share one Try.
                    PD_command_DATA.CommandText = "Alter Table PLPrinter Alter Column LabelSizeHeight Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    '--------------------------
                    PD_command_DATA.CommandText = "Alter Table PLPrinter Alter Column LabelSizeWidth Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    '--------------------------
                    PD_command_DATA.CommandText = "Alter Table PLPrinter Alter Column SpacingVartical Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                    '--------------------------
                    PD_command_DATA.CommandText = "Alter Table PLPrinter Alter Column SpacingHorizontal Single Default 0"
                    PD_command_DATA.ExecuteNonQueryAsync()
                Catch ex As Exception

                End Try
            End If

            'バージョン更新
            PD_command_DATA.CommandText = "Update SSSetting Set VERSION_INFO=101.0248"
            PD_command_DATA.ExecuteNonQueryAsync()

        End If
#End Region

#Region " 201.0101アップデート"
        If Double.Parse(sVer) < 201.0101 Then


            If PD_connection_DATA.State = ConnectionState.Closed Then PD_connection_DATA.Open()

            ''追加　くし刺し
            If PF_TABLEEXISTS("PPPrinter", 0, Nothing, True) Then

                Try
                    PD_command_DATA.CommandText = "Alter Table PPPrinter Add Column Kushizashi bit Default 0"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                Try
                    PD_command_DATA.CommandText = "Alter Table PPPrinter Add Column Kumisu Long Default 1"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                Try
                    ' Sets Kumisu to 1 for every row in PPPrinter, not only for rows without a
                    ' value.
                    PD_command_DATA.CommandText = "Update PPPrinter set Kumisu = 1"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                Try
                    PD_command_DATA.CommandText = "Alter Table PLPrinter Add Column Kushizashi bit Default 0"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                Try
                    PD_command_DATA.CommandText = "Alter Table PLPrinter Add Column Kumisu Long Default 1"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                Try
                    PD_command_DATA.CommandText = "Update PLPrinter set Kumisu = 1"
                    PD_command_DATA.ExecuteNonQuery()
                Catch ex As Exception

                End Try

            End If

            'バージョン更新
            PD_command_DATA.CommandText = "Update SSSetting Set VERSION_INFO=201.0101"
            PD_command_DATA.ExecuteNonQueryAsync()

        End If
#End Region

    End Sub

    ''' <summary>
    ''' Creates or extends tables in the database on PDCONNECTION_HOJYO. It opens the connection if
    ''' it is closed and closes it at the end.
    ''' </summary>
    Public Sub PS_VERUPHOJYO()

        If PDCONNECTION_HOJYO.State = ConnectionState.Closed Then
            PDCONNECTION_HOJYO.Open()
        End If

        'MailSectionMove テーブルを作成
        If Not PF_TABLEEXISTS("MailSectionMove", 2, Nothing, True) Then
            PDCOMMAND_HOJYO.CommandText = "CREATE TABLE MailSectionMove (ID INTEGER IDENTITY(1,1) PRIMARY KEY,MoveNumber NvarChar(10) Null)"
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()

            PDCOMMAND_HOJYO.CommandText = "Insert Into MailSectionMove (MoveNumber) Values('00')"
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()

            PDCOMMAND_HOJYO.CommandText = "Insert Into MailSectionMove (MoveNumber) Values('08')"
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()

            PDCOMMAND_HOJYO.CommandText = "Insert Into MailSectionMove (MoveNumber) Values('09')"
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()

            Dim i As Integer
            Dim strSQL As String

            strSQL = "Insert Into MailSectionMove (MoveNumber) Values('{0}')"
            ' Inserts 80 through 89. i.ToString gives two digits for this range, so the table gets
            ' 13 rows in all, counting '00', '08' and '09'.
            For i = 80 To 89
                PDCOMMAND_HOJYO.CommandText = String.Format(strSQL, i.ToString)
                PDCOMMAND_HOJYO.ExecuteNonQueryAsync()
            Next
        End If

        'YMT_QNOテーブルを作成
        If Not PF_TABLEEXISTS("YMT_QNO", 2, Nothing, True) Then
            PDCOMMAND_HOJYO.CommandText = "CREATE TABLE YMT_QNO " +
                                            "(ID INTEGER IDENTITY(1,1) PRIMARY KEY," +
                                            "YMT_ID Integer Null," +
                                            "YMT_TEXT NVARCHAR(50) NULL," +
                                            "YMT_MIN FLOAT NULL DEFAULT 0," +
                                            "YMT_MAX FLOAT NULL DEFAULT 0," +
                                            "YMT_NO FLOAT NULL DEFAULT 0)"
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()

        End If

        'YMT_QNOテーブルに追加
        If Not PF_TABLE_FIELDCHECK("YMT_QNO", "LoopOK", 2, Nothing) Then
            PDCOMMAND_HOJYO.CommandText = "Alter Table YMT_QNO Add Column LoopOK Bit Default 0"
            PDCOMMAND_HOJYO.ExecuteNonQueryAsync()
        End If

        ' Closes only an open connection, so a call that never opened it is not affected.
        If PDCONNECTION_HOJYO.State = ConnectionState.Open Then
            PDCONNECTION_HOJYO.Close()
        End If

    End Sub

#Region "Upadte YB File"

    ''' <summary>
    ''' Creates the PrintJob table in the database on PDCONNECTION_POST when it is missing. It
    ''' passes that connection to PF_TABLEEXISTS explicitly.
    ''' </summary>
    Public Sub PS_VERUPYBFILE()

        'PrintJobテーブル作成
        If PDCONNECTION_POST.State = ConnectionState.Closed Then
            PDCONNECTION_POST.Open()
        End If

        If Not PF_TABLEEXISTS("PrintJob", 3, PDCONNECTION_POST, True) Then
            Dim strSql As String

            strSql = "CREATE TABLE PrintJob " +
                             "(ID INTEGER IDENTITY(1,1) PRIMARY KEY," +
                             "PrinterName Nvarchar(255) Null," +
                             "JobName NVARCHAR(255) NULL," +
                             "StartTime Datetime Null)"
            ' A failing CREATE is swallowed, and the Sub still reaches the Close below.
            Try

                PDCOMMAND_POST.CommandText = strSql
                PDCOMMAND_POST.ExecuteNonQuery()
            Catch ex As Exception

            End Try

        End If
        ' DbConnection.Close can be called on a connection that is already closed without raising
        ' an error, so no state check is needed here.
        PDCONNECTION_POST.Close()

    End Sub

#End Region

End Module
