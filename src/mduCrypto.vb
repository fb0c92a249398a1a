Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public Module mduCrypto
    ''' <summary>
    ''' GetLicenseStatus yields only Licen or None; no code here returns Expire or Trial.
    ''' </summary>
    Public Enum eAUTHORIZ
        None = 0
        Expire
        Trial
        Licen
    End Enum
    ''' <summary>
    ''' Computed once, when the module is first used. lisensePath is joined directly before the file
    ''' name, so it needs a trailing separator to name a folder. GetFullPath then normalizes the
    ''' result.
    ''' </summary>
    Public cLICFILE_PATH As String = Path.GetFullPath(Application.StartupPath & "\" & My.Settings.lisensePath & "SpcLic.dat")
    ''' <summary>
    ''' 32 bytes selects AES-256. EncryptToHexString and DecryptToString share this array, so a file
    ''' decrypts only with the key that wrote it.
    ''' </summary>
    Private key As Byte() = New Byte(31) {} '暗号化の秘密鍵 (32バイト) を設定

    ''' <summary>
    ''' Every status other than Licen, including Expire, gets the trial-use text.
    ''' </summary>
    Public Function LicenceStsString(lic As eAUTHORIZ) As String
        Select Case lic
            Case eAUTHORIZ.Licen
                Return "ライセンス" & vbCrLf & "認証済み"
            Case Else
                Return "お試し利用" & vbCrLf & "中です。"
        End Select

    End Function
    Public Function GetLicenseStatus() As eAUTHORIZ
        Dim pcInfo As String = mduJsonDt.gPcCode
        Dim lic As String = ""
        If IO.File.Exists(cLICFILE_PATH) Then
            lic = IO.File.ReadAllText(cLICFILE_PATH)
        End If

        ' A missing file leaves lic empty, so DecryptToString returns "", IsMatch fails and the
        ' result is None.
        Dim shuPc As String = DecryptToString(lic)
        Dim sltAuth = eAUTHORIZ.None
        If IsMatch(pcInfo, shuPc) Then
            Return eAUTHORIZ.Licen
        Else
            Return sltAuth
        End If
    End Function
    Public Function TrialLimit() As DateTime
        If String.IsNullOrEmpty(My.Settings.TrialStartTime) Then
            Return Date.MinValue
        End If

        ' Worked: a start at any time on day D gives D+16 at midnight. Minus one minute that is
        ' D+15 at 23:59, and .Date truncates it to D+15 at midnight, the last trial day.
        Return mduJsonDt.SettingsTrialStartTime.Date.AddDays(16).AddMinutes(-1).Date
    End Function
    Public Function SaveLicFile() As Boolean
        Try
            ' The machine code is encrypted with a fresh time-based IV and written as wrapped hex.
            ' Any failure is logged and reported as False.
            Dim lic As String = mduCrypto.EncryptToHexString(mduJsonDt.gPcCode, True)
            IO.File.WriteAllText(cLICFILE_PATH, lic)
        Catch ex As Exception
            mduLog.WriteErr("exception mduCrypto.SaveLicFile: {0}", ex.Message, Nothing, Nothing)
            Return False
        End Try
        Return True
    End Function
    Public Function IsMatch(sInfo As String, license As String) As Boolean

        ' Both strings must split into exactly four comma fields of at least three characters
        ' each.
        Dim shuPc As String() = sInfo.Split(",")
        Dim shuLiz As String() = license.Split(",")

        If shuPc.Length <> 4 Or shuLiz.Length <> 4 Then
            Return False
        End If

        For i As Integer = 0 To 3
            If shuPc(i).Length < 3 Then Return False
            If shuLiz(i).Length < 3 Then Return False
        Next

        ' Fields 0 and 1 must both agree, and then a match in field 2 or field 3 is enough. For
        ' example, "aaa,bbb,ccc,ddd" matches "aaa,bbb,xxx,ddd" but not "aaa,zzz,ccc,ddd".
        If shuPc(0) <> shuLiz(0) Or shuPc(1) <> shuLiz(1) Then
            Return False
        End If
        If (shuPc(2) = shuLiz(2)) Or (shuPc(3) = shuLiz(3)) Then
            Return True
        End If

        Return False
    End Function

    Public Function EncryptToHexString(plainText As String, Optional newline As Boolean = False) As String
        Dim enc As String = ""
        Dim sDt As String = DateTime.Now.ToString("yyMMddHHmmss")

        Using objRme As New AesManaged()
            objRme.Key = key '暗号化の秘密鍵
            ' The IV is the 16-byte MD5 of the current time to the second, so outputs made in
            ' different seconds differ even for the same text.
            objRme.IV = GetMd5(sDt)
            enc = BitConverter.ToString(EncryptStringToBytes_Aes(plainText, objRme.Key, objRme.IV))
            enc = enc.ToLower.Replace("-", "")
            ' The hex IV follows the ciphertext, so DecryptToString can recover it from the last
            ' 32 hex characters.
            enc += BitConverter.ToString(objRme.IV).ToLower.Replace("-", "")
        End Using

        Dim rEnc As String = ""
        ' Wraps the hex into 20-character lines, each ending in CRLF. For example, 16 bytes of
        ' ciphertext plus the 16-byte IV is 64 characters, giving lines of 20, 20, 20 and 4.
        For pos As Integer = 0 To enc.Length Step 20
            Dim len As Integer = 20
            If enc.Length - pos < 20 Then
                len = (enc.Length - pos)
            End If
            rEnc = rEnc & enc.Substring(pos, len) & vbCrLf
        Next
        Return rEnc
    End Function
    Public Function DecryptToString(cipherText As String) As String
        Dim jmText As String = ""
        ' Removing spaces and CRLF breaks turns the wrapped file text back into plain hex.
        cipherText = cipherText.Replace(" ", "")
        cipherText = cipherText.Replace(vbCrLf, "")
        ' ivPos is the ciphertext length in bytes, the total minus the trailing 16-byte IV. For
        ' example, 64 hex characters give 32 bytes and ivPos 16. Fewer than 16 ciphertext bytes
        ' returns "".
        Dim ivPos As Integer = (cipherText.Length \ 2) - 16
        If ivPos < 16 Then Return ""

        ' iv receives the leading ciphertext bytes, and pc below receives the trailing 16 IV
        ' bytes.
        Dim iv(ivPos - 1) As Byte
        For i As Integer = 0 To ivPos - 1
            iv(i) = Convert.ToByte(cipherText.Substring(i * 2, 2), 16)
        Next
        Dim pc(15) As Byte
        For i As Integer = 0 To 15
            pc(i) = Convert.ToByte(cipherText.Substring((ivPos + i) * 2, 2), 16)
        Next

        Using objRme As New AesManaged()
            objRme.Key = key '復号化の秘密鍵
            objRme.IV = pc
            jmText = DecryptStringFromBytes_Aes(iv, objRme.Key, objRme.IV)
        End Using

        Return jmText
    End Function
    Public Function EncryptStringToBytes_Aes(plainText As String, Key As Byte(), IV As Byte()) As Byte()
        Using objRme As New AesManaged()
            objRme.Key = Key
            objRme.IV = IV
            Dim crypt = objRme.CreateEncryptor(objRme.Key, objRme.IV)

            Using strmEnc As New MemoryStream()
                Using cynEnc As New CryptoStream(strmEnc, crypt, CryptoStreamMode.Write)
                    Using stmwEnc As New StreamWriter(cynEnc)
                        '暗号化ストリームに対する書き込みは暗号化されます。
                        stmwEnc.Write(plainText)
                    End Using

                    ' Reached after the StreamWriter is disposed, which flushes it and closes the
                    ' CryptoStream so the final padded block is written. ToArray still works on
                    ' the closed MemoryStream.
                    Return strmEnc.ToArray()
                End Using
            End Using
        End Using
    End Function
    Public Function DecryptStringFromBytes_Aes(cipherText As Byte(),
                                               Key As Byte(),
                                               IV As Byte()) As String
        Dim jmText As String = ""
        ' Any failure, such as a wrong key or bad padding, is swallowed and gives an empty string.
        Try
            Using objRme As New AesManaged()
                objRme.Key = Key
                objRme.IV = IV
                'Create a decryptor to perform the stream transform.
                Dim decryptor = objRme.CreateDecryptor(objRme.Key, objRme.IV)
                'Create the streams used for decryption.
                Using msDecrypt As New MemoryStream(cipherText)
                    Using csDecrypt As New CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read)
                        Using srDecrypt As New StreamReader(csDecrypt)
                            '復号化ストリームからストリームリーダーを作成して復号化します。
                            jmText = srDecrypt.ReadToEnd()
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
        End Try
        Return jmText
    End Function
    Public Function GetMd5(text As String) As Byte()
        Dim src As String = text
        ' The MD5 of the UTF-8 bytes is 16 bytes long, the size AES needs for an IV.
        Dim srcBytes = System.Text.Encoding.UTF8.GetBytes(src) '文字列をバイト配列に変換()
        Dim md5 = New System.Security.Cryptography.MD5CryptoServiceProvider() '暗号化・複号化作成

        Dim hashBytes As Byte() = md5.ComputeHash(srcBytes) 'バイト配列を暗号化して、バイト配列化
        md5.Clear() '暗号化・複号化後処理

        Return hashBytes '変換した値を返す()
    End Function
End Module
