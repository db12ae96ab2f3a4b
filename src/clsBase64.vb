Imports System.Text
Public Class clsBase64
    'common Base64 encoding table
    Private Const Base64Chars As String = _
        "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/"

    'Test encoder
    Shared Function Base64Encode(ByRef byteData() As Byte) As String
        ' Packs each run of three bytes into a 24-bit accumulator and emits four 6-bit table
        ' characters; an empty array skips the loop and returns an empty string.
        On Error GoTo ErrorHandler
        ' Converts byte array data into a Base64 string.
        Dim x As Long, y As Long
        Dim accum As Long
        Dim strPad As String
        strPad = ""
        Dim strResult As String
        strResult = ""
        For x = 0 To UBound(byteData) - 0
            If (x Mod 3) = 0 Then accum = 0
            accum = accum * 256 + byteData(x) ' Makes room for next byte.
            If x = UBound(byteData) Then ' On last pass, adds = to pad result.
                ' Shifts a short final group up to 24 bits: one leftover byte (x Mod 3 = 0) shifts
                ' twice and adds two "=", two bytes shift once, a full group none.
                For y = 0 To 1 - (x Mod 3)
                    accum = accum * 256 ' Right shift the inserted zeros.
                    strPad = strPad & "="
                Next y
            End If
            If ((x Mod 3) = 2) Or (x = UBound(byteData)) Then ' Do every 3 bytes.
                ' Example: the single byte 77 becomes 77*65536 = 5046272, giving indices 19, 16,
                ' 0, 0, i.e. "TQAA".
                strResult = strResult & Mid(Base64Chars, ((accum \ 262144) And 63) + 1, 1)
                strResult = strResult & Mid(Base64Chars, ((accum \ 4096) And 63) + 1, 1)
                strResult = strResult & Mid(Base64Chars, ((accum \ 64) And 63) + 1, 1)
                strResult = strResult & Mid(Base64Chars, ((accum \ 1) And 63) + 1, 1)
            End If
        Next x
        ' Swaps the trailing zero-derived characters for the padding, so "TQAA" becomes "TQ==".
        Base64Encode = Left(strResult, Len(strResult) - Len(strPad)) & strPad
        Exit Function
ErrorHandler:
        WriteTraceLog("System Error" & vbCrLf & Err.Description, Nothing)
        ' Returns whatever characters were built before the error.
        Base64Encode = strResult
    End Function


    'Test decoder
    Shared Function Base64Decode(ByVal strData As String) As Byte()
        ' Every four characters rebuild one 24-bit value that is split into three bytes.
        On Error GoTo ErrorHandler
        ' Converts Base64 data strings into byte arrays.
        Dim strDiscard As String
        strDiscard = ""
        Dim chBuffer(-1) As Byte
        Dim x As Long
        Dim accum As Long
        Dim bytDecodedData() As Byte
        ReDim bytDecodedData(-1)
        For x = 0 To Len(strData) - 1
            If (x Mod 4) = 0 Then
                accum = 0
                strDiscard = ""
            End If
            If InStr(Base64Chars, Mid(strData, x + 1, 1)) > 0 Then
                accum = accum * 64 + (InStr(Base64Chars, Mid(strData, x + 1, 1)) - 1)
            Else
                ' Characters outside the table, such as "=", add zero bits and are tallied so
                ' their bytes can be dropped.
                accum = accum * 64
                strDiscard = strDiscard & Mid(strData, x + 1, 1)
            End If
            If (x Mod 4) = 3 Or x = Len(strData) - 1 Then
                If UBound(bytDecodedData) < 0 Then
                    ReDim bytDecodedData(2)
                Else
                    ReDim Preserve bytDecodedData(UBound(bytDecodedData) + 3)
                End If
                ' For "TQ==", accum = 5046272 yields the bytes 77, 0, 0.
                bytDecodedData(UBound(bytDecodedData) - 2) = (accum \ 65536) Mod 256
                bytDecodedData(UBound(bytDecodedData) - 1) = (accum \ 256) Mod 256
                bytDecodedData(UBound(bytDecodedData) - 0) = (accum \ 1) Mod 256
                ' Removes one byte per discarded character in this group, so "TQ==" leaves only
                ' 77.
                ReDim Preserve bytDecodedData(UBound(bytDecodedData) - Len(strDiscard))
            End If
        Next x
        Base64Decode = bytDecodedData
        Exit Function
ErrorHandler:
        WriteTraceLog("System Error" & vbCrLf & Err.Description, Nothing)
        ' Returns an empty array rather than partial data after logging.
        Base64Decode = chBuffer
    End Function
End Class
