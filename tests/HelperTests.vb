Imports System.Security.Cryptography
Imports Xunit
Imports WindowsApp1.SCAPI_UTILS
Imports WindowsApp1.SCAPI_STATUS
Imports WindowsApp1.enc_aes

Public Class ScapiUtilsTests

    <Fact>
    Public Sub Bytes_to_hex_pad_in_BinToStr_and_not_in_StrToHexStr()
        ' BinToStr fills a buffer sized beforehand, here four spaces for two bytes. StrToHexStr
        ' appends to what the variable already holds, here the "x".
        Dim padded = Space(4), plain = "x"
        BinToStr("A" & vbLf & "Z", padded, 2)
        StrToHexStr("A" & vbLf, plain)
        ' 'A' becomes 41 and the line feed becomes 0A, so BinToStr writes two digits per byte.
        ' Only the first two characters are converted, so the 'Z' is left out.
        Assert.Equal("410A", padded)
        ' StrToHexStr writes the line feed as the single digit A, with no leading zero.
        Assert.Equal("x41A", plain)
    End Sub

    <Fact>
    Public Sub StrToBin_adds_a_zero_byte_and_rounds_odd_lengths_to_even()
        Dim even_bytes() As Byte = Nothing, three() As Byte = Nothing, five() As Byte = Nothing
        StrToBin("0A0B", even_bytes)
        StrToBin("ABC", three)
        StrToBin("ABCDE", five)
        ' Each hex pair becomes one byte, and one zero byte always follows them.
        Assert.Equal(New Byte() {10, 11, 0}, even_bytes)
        ' With three digits, the last digit C stands alone and becomes the high half of a byte,
        ' C0.
        Assert.Equal(New Byte() {&HAB, &HC0, 0}, three)
        ' With five digits, the pairs AB and CD are kept and the trailing E does not appear in the
        ' result.
        Assert.Equal(New Byte() {&HAB, &HCD, 0}, five)
    End Sub

    <Fact>
    Public Sub Hex_pairs_become_characters_appended()
        Dim bin = "", chars = "x"
        StrToBin2("4142", bin)
        ' StrToBin2 replaces the variable's contents, while StrHexToCharCode appends after the
        ' "x". Both turn 41 and 42 into the characters A and B.
        StrHexToCharCode("4142", chars)
        Assert.Equal("AB", bin)
        Assert.Equal("xAB", chars)
    End Sub

    <Fact>
    Public Sub HexToDec_reads_both_cases_and_bad_input_as_zero()
        Dim values As New List(Of Short)
        For Each digit In {"a", "F", "7", "G", " ", ""}
            ' Starting at -1 shows that HexToDec writes 0 itself for G, a space and the empty
            ' string, rather than leaving the value untouched.
            Dim value As Short = -1
            HexToDec(digit, value)
            values.Add(value)
        Next
        Assert.Equal(New Short() {10, 15, 7, 0, 0, 0}, values)
    End Sub

    <Fact>
    Public Sub Pinx_reads_odd_characters_and_appends()
        Dim pin2 = "x", pin2_len = 1
        ' Four PIN characters append eight characters after the "x", while pin2_len grows by four,
        ' from 1 to 5.
        pinx("1234", 4, pin2, pin2_len)
        Assert.Equal("x40905010", pin2)
        Assert.Equal(5, pin2_len)
    End Sub

End Class

Public Class ScapiStatusTests

    <Fact>
    Public Sub Error_text_reads_the_status_by_its_rc()
        ' The text has the form "name : kind error : words". With SCAPI_FAILED, the status is
        ' looked up in the SCAPI table, and a status with no entry there reads UNKNOWN ERROR.
        Assert.Equal("F : SCAPI error : PIN INCORRECT", error_text("F", SCAPI_FAILED, SCAPI_STATUS_INCORRECT_PIN))
        Assert.Equal("F : SCAPI error : UNKNOWN ERROR", error_text("F", SCAPI_FAILED, SCAPI_STATUS_CID_NOT_FOUND))
        ' SCard codes are printed in hex, so 26 appears as 0x1A. BioCardAPI and APC codes are
        ' printed as digits, and a success rc falls back to the plain "error :" form.
        Assert.Equal("F : SCard error : 0x1A", error_text("F", SCAPI_SCARD_FAILED, 26))
        Assert.Equal("F : BioCardAPI error : 8002", error_text("F", SCAPI_BIOCARDAPI_FAILED, BIOCARDAPI_STATUS_INVALID_DATA))
        Assert.Equal("F : SAS error : NOT MATCH", error_text("F", SAS_FAILED, SW_NOT_MATCH))
        Assert.Equal("F : SAS error : USER AUTHENTICATE FAILED", error_text("F", SAS_FAILED, SAS_STATUS_AUTHEN_FAILED))
        Assert.Equal("F : APC error : 5", error_text("F", APC_FAILED, 5))
        Assert.Equal("F : error : 7", error_text("F", SCAPI_SUCCESS, 7))
    End Sub

    <Fact>
    Public Sub Unlisted_codes_are_unknown_errors()
        ' Codes outside the tables give the same UNKNOWN ERROR text, whether they are large, like
        ' 70000, or small, like 1.
        Assert.Equal("UNKNOWN ERROR", GetSCAPIErrText(70000))
        Assert.Equal("UNKNOWN ERROR", GetSASErrText(1))
    End Sub

End Class

Public Class CipherTests

    <Fact>
    Public Sub Aes_gives_the_input_back_with_the_same_pass_only()
        Dim secret = AES_Encrypt("ครู 1100100100011", "pass")
        Assert.Equal("ครู 1100100100011", AES_Decrypt(secret, "pass"))
        ' The wrong pass still returns a string, only a different one. Text that is not base64
        ' yields an empty string rather than an exception.
        Assert.NotEqual("ครู 1100100100011", AES_Decrypt(secret, "other"))
        Assert.Equal("", AES_Decrypt("not base64!", "pass"))
    End Sub

    <Fact>
    Public Sub Triple_des_gives_the_input_back_with_the_same_key_only()
        Dim secret = New WindowsApp1.Simple3Des("key").EncryptData("ครู 1100100100011")
        Assert.Equal("ครู 1100100100011", New WindowsApp1.Simple3Des("key").DecryptData(secret))
        ' A wrong key may either throw CryptographicException, which leaves other as Nothing, or
        ' return different text. Either way it does not equal the input.
        Dim other As String = Nothing
        Try
            other = New WindowsApp1.Simple3Des("other").DecryptData(secret)
        Catch ex As CryptographicException
        End Try
        Assert.NotEqual("ครู 1100100100011", other)
    End Sub

End Class
