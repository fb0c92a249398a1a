Imports System.Security.Cryptography
Imports System.Text

Public Module mduJsonDt

    ''' <summary>
    ''' Flag values that combine bitwise; Readied is ConfirmCd Or Trial, which is 3. Stored status
    ''' values stay within a Byte because SettingsStatus converts through CByte.
    ''' </summary>
    <Flags>
    Public Enum eStatus As Byte
        Start = 0
        ConfirmCd = 1   '第一段階の認証完了。
        Trial = 2       '体験期間
        BuyReq = 4      '購入申請中
        Payment = 8     '決済完了
        Permission = 16 '承認
        Readied = ConfirmCd Or Trial '購入申請前の状態
    End Enum

    ''' <summary>
    ''' The stored status is the flag value multiplied by this number, and the getter rejects any
    ''' decoded number that is not a multiple of it. For example, Readied (3) is stored as Base64 of
    ''' the text "213".
    ''' </summary>
    Private Const cSTS_MODU As Integer = 71 '偶数をそのまま表示されると使ったかわかってしまうので自明でないように。適当な素数。
    ''' <summary>
    ''' Exposes the six-digit serial, while the setting holds the nine-character form with three
    ''' check characters. The getter returns "" when the setting is empty or its check characters do
    ''' not match.
    ''' </summary>
    Public Property SettingsSerId As String
        Get
            If String.IsNullOrEmpty(My.Settings.SeriId) Then Return ""
            Return SerIdStr9ToNumStr6(My.Settings.SeriId)
        End Get
        Set(value As String)
            If String.IsNullOrEmpty(value) Then
                My.Settings.SeriId = ""
                Exit Property
            End If
            Try
                ' Left-pads with zeros and keeps the last six characters, so "42" becomes "000042"
                ' and "1234567" becomes "234567". Text that does not parse as an integer is turned
                ' into 0 by SerialId6ToStr9, which gives "000000" plus its check.
                value = "000000" & value
                value = value.Substring(value.Length - 6)
                My.Settings.SeriId = SerialId6ToStr9(value)
            Catch ex As Exception
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Returns the raw nine-character serial only when its check characters verify, otherwise "".
    ''' </summary>
    Public Function GetSettingsSerId9() As String
        If Not CheckSerialIdStr(My.Settings.SeriId) Then Return ""
        Return My.Settings.SeriId
    End Function

    Public Property SettingsStatus As eStatus
        Get
            ' Any failure returns Start: an empty setting, bad Base64, non-numeric text, or a
            ' number not divisible by cSTS_MODU.
            If String.IsNullOrEmpty(My.Settings.Status) Then Return eStatus.Start
            Dim iDat As Integer = 0

            Try
                iDat = Integer.Parse(Encoding.GetEncoding("UTF-8").GetString(Convert.FromBase64String(My.Settings.Status)))
                If iDat Mod cSTS_MODU <> 0 Then Return eStatus.Start
                iDat = iDat \ cSTS_MODU
            Catch ex As Exception
                Return eStatus.Start
            End Try
            Return CByte(iDat)
        End Get
        Set(value As eStatus)
            Try
                ' Writes Base64 of the decimal text of the scaled value. If anything throws, the
                ' previous stored value is left unchanged.
                Dim sDat As String = (CByte(value) * cSTS_MODU).ToString()
                My.Settings.Status = Convert.ToBase64String(Encoding.GetEncoding("UTF-8").GetBytes(sDat))
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Stored as Base64 of "yyyy/MM/dd HH:mm:ss" with the first two characters moved to the end.
    ''' Any read failure, including a null or short setting, yields DateTime.MinValue.
    ''' </summary>
    Public Property SettingsTrialStartTime As DateTime
        Get
            Dim dtValue As DateTime = DateTime.MinValue
            Try
                Dim sDat As String = My.Settings.TrialStartTime
                If sDat.Length < 3 Then Return dtValue
                ' Undoes the setter's rotation by moving the last two characters back to the
                ' front. For example, a stored "CDEFAB" is read as "ABCDEF" before Base64
                ' decoding.
                sDat = sDat.Substring(sDat.Length - 2, 2) & sDat.Substring(0, sDat.Length - 2)
                dtValue = DateTime.Parse(Encoding.GetEncoding("UTF-8").GetString(Convert.FromBase64String(sDat)))
            Catch ex As Exception
            End Try
            Return dtValue
        End Get
        Set(value As DateTime)
            Try
                Dim sDat As String
                sDat = value.ToString("yyyy/MM/dd HH:mm:ss")
                sDat = Convert.ToBase64String(Encoding.GetEncoding("UTF-8").GetBytes(sDat))
                My.Settings.TrialStartTime = sDat.Substring(2) & sDat.Substring(0, 2)
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Uses the same two-character rotation over Base64 as SettingsTrialStartTime. An empty
    ''' password encodes to "", so Substring(2) throws inside the Try and the stored value stays as
    ''' it was.
    ''' </summary>
    Public Property SettingsPassword As String
        Get
            Dim sValue As String = ""
            Try
                Dim sDat As String = My.Settings.Password
                If sDat.Length < 3 Then Return sValue
                sDat = sDat.Substring(sDat.Length - 2, 2) & sDat.Substring(0, sDat.Length - 2)
                sValue = Encoding.GetEncoding("UTF-8").GetString(Convert.FromBase64String(sDat))
            Catch ex As Exception
            End Try
            Return sValue
        End Get
        Set(value As String)
            Try
                Dim sDat As String
                sDat = Convert.ToBase64String(Encoding.GetEncoding("UTF-8").GetBytes(value))
                My.Settings.Password = sDat.Substring(2) & sDat.Substring(0, 2)
            Catch ex As Exception
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Name, mail address and the pending new mail and password use plain Base64 through the
    ''' helpers below, without the rotation.
    ''' </summary>
    Public Property SettingsShimei As String
        Get
            Return GetFromBase64(My.Settings.shimei)
        End Get
        Set(value As String)
            My.Settings.shimei = ConvToBase64(value)
        End Set
    End Property
    Public Property SettingsMailAddress As String
        Get
            Return GetFromBase64(My.Settings.sMailAdr)
        End Get
        Set(value As String)
            My.Settings.sMailAdr = ConvToBase64(value)
        End Set
    End Property
    Public Property SettingsNewMailAddress As String
        Get
            Return GetFromBase64(My.Settings.newMailAdr)
        End Get
        Set(value As String)
            My.Settings.newMailAdr = ConvToBase64(value)
        End Set
    End Property
    Public Property SettingsNewPassWord As String
        Get
            Return GetFromBase64(My.Settings.newPassword)
        End Get
        Set(value As String)
            My.Settings.newPassword = ConvToBase64(value)
        End Set
    End Property
    ''' <summary>
    ''' Returns "" for empty input and for text that is not valid Base64, so callers never see an
    ''' exception.
    ''' </summary>
    Private Function GetFromBase64(sBase64 As String) As String
        Dim sShimei As String = ""
        Try
            If Not String.IsNullOrEmpty(sBase64) Then
                sShimei = Encoding.GetEncoding("UTF-8").GetString(Convert.FromBase64String(sBase64))
            End If
        Catch ex As Exception
        End Try

        Return sShimei
    End Function
    ''' <summary>
    ''' Empty input stays "", so assigning "" through a property clears the stored setting.
    ''' </summary>
    Private Function ConvToBase64(value As String) As String
        Dim sBase64 As String = ""

        If Not String.IsNullOrEmpty(value) Then
            Try
                sBase64 = Convert.ToBase64String(Encoding.GetEncoding("UTF-8").GetBytes(value))
            Catch ex As Exception
            End Try
        End If
        Return sBase64
    End Function

    Public Sub ClearSettingsAndLicense()
        ' The status is reset first, and the value handed to clsLicClnt is read back through the
        ' getter. It is Start unless the write failed.
        SettingsStatus = eStatus.Start
        clsLicClnt.NotifyStatus(SettingsStatus)
        ' These settings are written raw as "", which the getters above treat as MinValue and ""
        ' respectively.
        My.Settings.TrialStartTime = ""
        My.Settings.SeriId = ""
        SettingsShimei = ""
        My.Settings.KozaBango = ""
        My.Settings.position = "座標(column)[列の](row)行目"
        My.Settings.left = "左に進む"
        My.Settings.top = "上に上がる"
        My.Settings.right = "右に進む,ミニに進む"
        My.Settings.bottom = "下に下がる"
        My.Settings.guideRow = ""
        My.Settings.guideCol = ""
        My.Settings.qryPos = "現在の座標を読み上げ"
        My.Settings.guidePos = False
        My.Settings.UrlAlcOk = ""
        My.Settings.messageFlag = 0
        My.Settings.MaruItems = "い,う,す,た,だ,る,ん,ね"
        My.Settings.QuestionItems = "いか,うか,すか,たか,のか,るか"
        My.Settings.AppendMaru = True
        My.Settings.AppendQuestion = True
        My.Settings.AppendCrLf = True
        My.Settings.continuous = True
        My.Settings.autoMove = 0
        My.Settings.macroName1 = ""
        My.Settings.macroName2 = ""
        My.Settings.macroParaNum1 = False
        My.Settings.macroParaNum2 = False

        My.Settings.showNewVersion = True

        SettingsNewMailAddress = ""
        SettingsNewPassWord = ""
        Try
            If System.IO.File.Exists(cLICFILE_PATH) Then
                Dim fi As New System.IO.FileInfo(cLICFILE_PATH)
                ' The read-only flag is cleared first because File.Delete throws on a read-only
                ' file. Any failure is logged rather than raised.
                If fi.IsReadOnly Then
                    fi.IsReadOnly = False
                End If
                System.IO.File.Delete(cLICFILE_PATH)
            End If
        Catch ex As Exception
            WriteErr("exception ClearSettingsAndLicense: {0}", ex.Message)
        End Try
    End Sub

    Public gPcCode As String = ""
    ''' <summary>
    ''' The three parts fill pc_code, pc_code_d and pc_code_n in UserDtFromSettings, in the same
    ''' order as GetSysInfoAry returns them.
    ''' </summary>
    Public gPcCodeAry As String() = {"", "", ""}
    ''' <summary>
    ''' Combines the decoded settings, the PC code parts and the current local time in "yyyy-MM-dd
    ''' HH:mm:ss" form.
    ''' </summary>
    Public Function UserDtFromSettings() As User
        Dim dat As New User With {
            .shimei = SettingsShimei,
            .mail_address = SettingsMailAddress,
            .password = SettingsPassword,
            .pc_code = gPcCodeAry(0),
            .pc_code_d = gPcCodeAry(1),
            .pc_code_n = gPcCodeAry(2),
            .client_time = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
        }
        Return dat
    End Function

    '入力機連番と連番文字（9文字）の相互変換
    Public Function SerialId6ToStr9(ByVal id As String) As String
        ' Text that does not parse leaves num at 0. The check is the first three hex characters of
        ' the MD5 of num+257 padded to six digits; for "42" it hashes "000299" and returns
        ' "000042" plus those characters.
        Dim num As Integer = 0
        Integer.TryParse(id, num)
        Dim chk As String = Md5Str((num + 257).ToString("D6")).Substring(0, 3)
        Return num.ToString("D6") & chk
    End Function
    Public Function CheckSerialIdStr(idStr9 As String) As Boolean
        ' Checking the length first makes the following Substring(0, 6) safe.
        If idStr9.Length <> 9 Then Return False
        ' Recomputes the check from the first six characters and compares the whole string.
        ' Because the hex is lowercase, check characters in upper case fail.
        If SerialId6ToStr9(idStr9.Substring(0, 6)) = idStr9 Then Return True
        Return False
    End Function
    Public Function SerIdStr9ToNumStr6(idStr As String) As String
        If Not CheckSerialIdStr(idStr) Then Return ""
        Return idStr.Substring(0, 6)
    End Function
    ''' <summary>
    ''' Returns 32 lowercase hex characters, since the dashes that BitConverter inserts are removed.
    ''' </summary>
    Public Function Md5Str(str As String) As String
        '文字列をbyte型配列に変換する
        Dim data As Byte() = Encoding.UTF8.GetBytes(str)

        'MD5CryptoServiceProviderオブジェクトを作成
        Dim md5 As New MD5CryptoServiceProvider()

        'ハッシュ値を計算する
        Dim bs As Byte() = md5.ComputeHash(data)

        'リソースを解放する
        md5.Clear()

        'byte型配列を16進数の文字列に変換
        Return BitConverter.ToString(bs).ToLower().Replace("-", "")
    End Function
End Module
