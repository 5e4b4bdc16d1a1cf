' Network helpers for the main form: reading a clock time from a configured URL, probing internet
' reachability, and checking two remote tab-separated feeds for a newer program version or newer
' data. Each URL comes from the run-message XML in PD_SYSTEM_SETTING through
' PF_GETXMLSELECTNODESINNERTEXT, and user-facing failures go through ShowXmlMessageBox. Both
' update checks honour an enable flag and a next-check date from PD_SYSTEM_SETTING. Both also
' require a downloaded body that starts with the same marker text and carries its value in the
' second tab field. The functions return a fallback value on exceptions instead of throwing them.
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.IO

Module basWeb
    ''' <summary>
    ''' The wininet call returns True when the machine reports any internet connection. The flags
    ''' written to the first argument are not read anywhere in this module.
    ''' </summary>
    Private Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef lpdwFlags As Integer, ByVal dwReserved As Integer) As Boolean
    Public Function PF_GETNTPTIME() As Date
        Dim intRes As Integer

        ' With no connection, the download is skipped and the local clock is returned at once.
        If InternetGetConnectedState(intRes, 0) Then
            Try
                Dim strWorkNTPURI As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML,
                                                                    "DspMessage", "FMMain", "URL", "TimeCheck", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

                Dim Uri As New Uri(strWorkNTPURI)
                Dim WC As New System.Net.WebClient()
                Dim strWork As String = WC.DownloadString(Uri)
                ' The line feed and the zone suffix are removed so that the whole text matches the
                ' exact pattern below. InvariantInfo expects English day and month abbreviations,
                ' a day without padding, a 24-hour time and a four-digit year.
                strWork = strWork.Replace(" JST", "").Replace(vbLf, "")
                WC.Dispose()
                Return DateTime.ParseExact(
    strWork,
    "ddd MMM d HH':'mm':'ss yyyy",
    System.Globalization.DateTimeFormatInfo.InvariantInfo,
    System.Globalization.DateTimeStyles.None)
            Catch exCOM As Exception
                ' Any failure falls back to the local clock, so callers always get a date. This
                ' covers a missing URL, a download error or text that does not fit the pattern.
                Return Now()
            End Try
        Else
            Return Now()
        End If

    End Function
    Public Function PF_WEBCHECK() As Boolean
        Dim intRes As Integer

        ' This state only decides which console message is written. The HEAD request below decides
        ' the result either way.
        If InternetGetConnectedState(intRes, 0) Then
            Console.WriteLine("インターネットに接続されています。")
        Else
            Console.WriteLine("インターネットに接続されていません。")
        End If

        Dim apnURL As String = "http://www.yahoo.com"
        Dim req As System.Net.HttpWebRequest = Nothing
        Dim resp As System.Net.HttpWebResponse = Nothing

        Try
            '要求の作成
            req = CType(System.Net.WebRequest.Create(apnURL), System.Net.HttpWebRequest)
            'HEADメソッドを設定
            req.Method = "HEAD"
            '応答の取得
            resp = CType(req.GetResponse(), System.Net.HttpWebResponse)
            resp.Close()
            Return True
        Catch plEX As Exception
            If Not resp Is Nothing Then
                resp.Close()
            End If
            Return False
        End Try

    End Function
    Public Function PF_UPDATECHECK() As Boolean

        ' Two gates run before any network access: the check must be enabled, and today must have
        ' reached the stored next-check date.
        If PD_SYSTEM_SETTING.sUpdateCheck = False Then
            Return False
        End If
        If Today < PD_SYSTEM_SETTING.sUpdateNext Then
            Return False
        End If
        Try
            ' The version compared is the file version of the running assembly.
            Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim strVER() As String = Nothing
            Dim strWorkURL As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML,
"DspMessage", "FMMain", "URL", "SystemCheck", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' In Visual Basic, comparing a string to Nothing with = also matches an empty string,
            ' so a blank URL entry takes this path too.
            If Nothing = strWorkURL Then
                ShowXmlMessageBox(PD_SYSTEM_SETTING.sRunMessageXML,
                    "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("URLNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Return False
            End If
            Dim Uri As New Uri(strWorkURL)
            'WebClient作成
            Try
                Dim WC As New System.Net.WebClient()
                'Uriオブジェクトを指定することによりファイルがダウンロードされる
                Dim strWork As String = WC.DownloadString(Uri)
                ' A body shorter than eight characters makes Substring throw, which ends in the
                ' catch below with the message box and False.
                If "torbenor" <> strWork.Substring(0, 8).ToLower Then
                    Return False
                End If
                ' Field 1 of the tab-separated body holds the published version in dotted
                ' four-part form.
                strVER = strWork.Split(vbTab)
                '後始末
                WC.Dispose()
            Catch plEX As Exception
                Console.WriteLine("PF_UPDATECHECK:" & plEX.Message)
                ShowXmlMessageBox(PD_SYSTEM_SETTING.sRunMessageXML,
                "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("UpdateCheckOut"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Return False
            End Try
            ' A body with no tab makes this index throw. The outer catch then returns False
            ' without showing a message.
            Dim psCheckVer() = strVER(1).Split(".")


            'バージョン比較
            Dim plMyVER() = fvi.FileVersion.Split(".")
            Dim strCheckVer As String = (Integer.Parse(psCheckVer(0)).ToString("000") & Integer.Parse(psCheckVer(1)).ToString("000") _
                & Integer.Parse(psCheckVer(2)).ToString("000") & Integer.Parse(psCheckVer(3)).ToString("000"))
            Dim strMyVer As String = (Integer.Parse(plMyVER(0)).ToString("000") & Integer.Parse(plMyVER(1)).ToString("000") _
                & Integer.Parse(plMyVER(2)).ToString("000") & Integer.Parse(plMyVER(3)).ToString("000"))
            If strCheckVer > strMyVer Then
                Return True
            End If


        Catch plEX As Exception
            Return False
        End Try
        Return False


    End Function
    ''' <summary>
    ''' When bolManual is True, both the enable flag and the next-check date are ignored. dtmWeb is
    ''' written only when the remote date is not newer.
    ''' </summary>
    Public Function PF_UPDATEYBCHECK(Optional bolManual As Boolean = False, Optional ByRef dtmWeb As Date = Nothing) As Boolean
        'ワークフォルダ更新日取得
        'web日付
        'php更新日付
        If bolManual = False Then
            If PD_SYSTEM_SETTING.sYbcodeCheck = False Then
                Return False
            End If
        End If
        If bolManual = False Then
            If Today < PD_SYSTEM_SETTING.sYbcodeNext Then
                Return False
            End If
        End If

        Try
            ' The database file's write time is the starting value. It is replaced by the stored
            ' date when the _Date table exists.
            Dim dtmUPDATE As Date = IO.File.GetLastWriteTime(PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb")
            Dim cnnOLEDB As New Data.OleDb.OleDbConnection("PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" + PD_SYSTEM_SETTING.sWorkFolder & "_MailFile.mdb")
            Dim cmmOLEDB As New OleDb.OleDbCommand()
            Try
                cmmOLEDB.Connection = cnnOLEDB
                cnnOLEDB.Open()
                If PF_TABLEEXISTS("_Date", 3, cnnOLEDB, True) = True Then
                    PD_SQLWORK = "Select [_Up] From _Date"
                    cmmOLEDB.CommandText() = PD_SQLWORK
                    ' A DBNull value in _Up fails the cast and lands in the outer catch, returning
                    ' False, after the Finally below has closed the connection.
                    dtmUPDATE = DirectCast(cmmOLEDB.ExecuteScalarAsync.Result, Date)
                Else
                    ' On first use, the table is created and seeded with the file's write time.
                    ' Later runs read that stored value instead of the file time, which later
                    ' writes would change.
                    PD_SQLWORK = "CREATE TABLE _Date (ID INTEGER IDENTITY(1,1) PRIMARY KEY,_Up DateTime)"
                    cmmOLEDB.CommandText() = PD_SQLWORK
                    cmmOLEDB.ExecuteNonQuery()
                    PD_SQLWORK = "Insert Into _Date (_Up) Values(?)"
                    cmmOLEDB.CommandText() = PD_SQLWORK
                    cmmOLEDB.Parameters.Add("@Up", OleDb.OleDbType.Date).Value = dtmUPDATE
                    cmmOLEDB.ExecuteNonQuery()

                End If

            Finally
                cnnOLEDB.Close()
                cmmOLEDB.Dispose()
                cnnOLEDB.Dispose()
            End Try

            Dim strVER() As String = Nothing
            Dim strWorkURL As String = PF_GETXMLSELECTNODESINNERTEXT(PD_SYSTEM_SETTING.sRunMessageXML,
            "DspMessage", "FMMain", "URL", "YbcodeCheck", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' An empty or missing URL shows the message and then runs End, which terminates the
            ' whole application rather than returning.
            If Nothing = strWorkURL Then
                ShowXmlMessageBox(PD_SYSTEM_SETTING.sRunMessageXML,
                    "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("URLNothing"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                End
            End If
            Dim Uri As New Uri(strWorkURL)

            'WebClient作成
            Try
                Dim WC As New System.Net.WebClient()
                'Uriオブジェクトを指定することによりファイルがダウンロードされる
                Dim strWork As String = WC.DownloadString(Uri)
                If "torbenor" <> strWork.Substring(0, 8).ToLower Then
                    Return False
                End If
                strVER = strWork.Split(vbTab)
                '後始末
                WC.Dispose()
            Catch plEX As Exception
                Console.WriteLine("PF_UPDATEYBCHECK:" & plEX.Message)
                ShowXmlMessageBox(PD_SYSTEM_SETTING.sRunMessageXML,
                "DspMessage", "FMMain", "MsgBox" & PF_XMLSTRING_INDEX("YbCodeCheckOut"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                Return False
            End Try
            '更新日付を比べる
            If strVER(1) > dtmUPDATE.ToString("yyyy/MM/dd") Then
                Return True
            Else
                ' The remote date is passed back only when no update is reported. CDate throws on
                ' an unparseable field, and the outer catch then returns False.
                dtmWeb = CDate(strVER(1))
                Return False
            End If
        Catch plEX As Exception
            Return False
        End Try

    End Function
    Public Sub PS_ZIP()

        ' The archive path and target folder are fixed, so this only works on a machine with these
        ' exact paths.
        Dim strFileName As String = "C:\VS2013\ZIP\201705021830_APNet.zip"
        Dim distDirectoryPath As String = "C:\VS2013\ZIP"
        ' Entry names are decoded as Shift_JIS. Extraction throws if the archive is missing or if
        ' an extracted file already exists.
        System.IO.Compression.ZipFile.ExtractToDirectory(strFileName, distDirectoryPath, System.Text.Encoding.GetEncoding("shift_jis"))
        MsgBox("OK")
    End Sub

End Module
