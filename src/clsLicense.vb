''' <summary>
''' Decides whether the program may run from the first line of License.dat. A line starting with
''' "***" is decrypted through clsCriptDes3 first. The full key made of Licensekey1 and Licensekey2
''' passes at once. The default key, when no evaluation date is stored, starts an evaluation through
''' SetLicEva. Any other value must equal clsEnv.Fields.EvaDate and fall within EvaDays of now.
''' SetLicEva writes the encrypted current time to License.dat and stores the same plain text as
''' EvaDate, so the two match on later checks.
''' </summary>
Public Class clsLicense

#Region " member const "

    ''' <summary>
    ''' When License.dat holds this value and no EvaDate is stored, LicCheck starts an evaluation.
    ''' </summary>
    Public Const DefLicensekey As String = "20090921112233"
    ''' <summary>
    ''' Number of days after the evaluation date during which LicCheck still returns True.
    ''' </summary>
    Public Const EvaDays As Integer = 15
    ''' <summary>
    ''' Once more than this many days have passed, LicCheck sets EvaWarning but still passes.
    ''' </summary>
    Public Const EvaDays2 As Integer = 10

    'キーナンバー
    Public Shared KeyNo As Integer = 1210

    'ライセンス情報
    Public Shared Licensekey1 = "WebFormInput"
    Public Shared LicenseDummy1 = "WebFormInput#200908011222"
    Public Shared LicenseDummy2 = "1122331222#RalroLin"
    ''' <summary>
    ''' Built from KeyNo, so changing KeyNo changes the full key that LicCheck accepts.
    ''' </summary>
    Public Shared Licensekey2 = "@" + "RalroLin#" + CStr(KeyNo) + "@@"
    Public Shared LicenseDummy3 = "RalroLin#200908011222"

    Public Shared Licensekey As String = ""
    Public Shared EvaWarning As Boolean = False


#End Region

    Public Shared Function LicCheck() As Boolean
        Dim result As Boolean = True
        Dim mt As System.Diagnostics.StackTrace _
            = New System.Diagnostics.StackTrace(False)
        ' Frame 0 is LicCheck itself; these names only prefix the log entry.
        Dim clnm As String = mt.GetFrame(0).GetMethod().ReflectedType.FullName
        Dim mtnm As String = mt.GetFrame(0).GetMethod().Name
        Try
            Dim AppPath As String = AppDomain.CurrentDomain.BaseDirectory
            Dim lic_str As String = ""
            Dim objR As System.IO.StreamReader = Nothing
            Try
                objR = New System.IO.StreamReader(AppPath + "License.dat", System.Text.Encoding.GetEncoding("Shift-JIS"))
                ' A failed read is ignored, and Licensekey keeps its earlier value, starting as
                ' "".
                Licensekey = objR.ReadLine
            Catch ex As Exception
            Finally
                If objR IsNot Nothing Then
                    objR.Close()
                End If
            End Try
            lic_str = Licensekey
            '暗号化されているか
            If lic_str.IndexOf("***") = 0 And lic_str.Length > 3 Then
                lic_str = lic_str.Substring(3)
                lic_str = clsCriptDes3.CryptDesStrs(lic_str, False, "CRYPT_KEY_PLACEHOLDER")
            End If

            If lic_str = (Licensekey1 & Licensekey2) Then
                result = True
                Return result
            End If

            ' First use: SetLicEva returns the new plain date string, which also becomes EvaDate,
            ' so the check below matches.
            If clsEnv.Fields.EvaDate = "" And lic_str = DefLicensekey Then
                lic_str = SetLicEva()
            End If
            If lic_str = clsEnv.Fields.EvaDate AndAlso IsDate(lic_str) Then
                ' Example: with an evaluation date of the 1st, on the 12th (11 days later) the
                ' check passes with a warning. On the 17th (16 days later) it fails, and so does
                ' any date in the future.
                If Now >= CDate(lic_str) And Now.AddDays(-EvaDays) <= CDate(lic_str) Then
                    If Now.AddDays(-EvaDays2) > CDate(lic_str) Then 'EvaDay2より大きい場合警告を出す
                        EvaWarning = True
                    End If
                    result = True
                Else
                    result = False
                End If
            Else
                result = False
            End If

        Catch ex As Exception
            WriteTraceLog(clnm + "." + mtnm, ex)
            result = False
        End Try


        Return result
    End Function


    Public Shared Function SetLicEva(Optional ByVal clear As Boolean = False) As String
        Try
            Dim AppPath As String = AppDomain.CurrentDomain.BaseDirectory
            Dim LicekeyEva As String = Now.ToString("yyyy/MM/dd HH:mm:ss")
            ' The "***" prefix lets LicCheck recognise this value and turn it back into
            ' LicekeyEva.
            Licensekey = "***" + clsCriptDes3.CryptDesStrs(LicekeyEva, True, "CRYPT_KEY_PLACEHOLDER")
            Dim objWriter As System.IO.StreamWriter = Nothing
            Try
                objWriter = New System.IO.StreamWriter(AppPath + "License.dat", False, System.Text.Encoding.GetEncoding("Shift-JIS"))
                objWriter.WriteLine(Licensekey)
            Catch ex As Exception
            Finally
                If objWriter IsNot Nothing Then
                    objWriter.Close()
                End If
            End Try


            '環境設定に評価日と評価フラグを設定する
            clsEnv.Fields.EvaDate = LicekeyEva
            clsEnv.Fields.EvaFlag = True
            clsEnv.serialize()

            Return LicekeyEva
        Catch ex As Exception
            Throw ex
        End Try
    End Function


End Class
