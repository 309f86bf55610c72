' Converts between raw character strings, hex-digit text and byte arrays, and declares the native
' SHA1Hash export. BinToStr and StrToHexStr write each character code as hex. StrToBin, StrToBin2
' and StrHexToCharCode read hex two digits at a time through HexToDec. pinx re-encodes a PIN. The
' string-output routines append to their ByRef argument, so callers pass an empty or prepared
' string.
Imports System.Runtime.InteropServices

Module SCAPI_UTILS

    'SCAPI_VB is Wrapper Of SCAPI_DLL , so can we change to SCAPI.bas ( because
    'it is declare of function in SCAPI_DLL
    Public Declare Function SHA1Hash Lib "scapi_ope.dll" (ByVal inBuf As String, ByVal inSize As Integer, ByVal outBuf As String, ByRef outSize As Integer, ByRef status As Integer) As Short

    '////////////////////////////////////////////
    '// Utilities for SCAPI cardservices
    '/////////////////////////////////////////////
    Public Sub BinToStr(ByRef BinIn As String, ByRef StrOut As String, ByVal size As Short)
        Dim I As Short
        Dim temp As String
        For I = 0 To size - 1
            temp = Right("0" + Hex(Asc(Mid(BinIn, I + 1, 1))), 2)
            StrOut = Trim(StrOut) + temp
        Next

    End Sub


    ' -- From reader.sas line 117
    Public Sub StrToBin(ByRef StrIn As String, ByRef ByteOut() As Byte)
        Dim len1, Temp, J As Short
        len1 = Len(StrIn)
        J = 1
        ' 27->14 ,21->11
        Temp = len1 / 2
        ' ReDim with upper bound Temp makes Temp + 1 elements, and the loop fills indexes 0 to
        ' Temp - 1.
        ReDim ByteOut(Temp)

        Dim H, L, AscVal As Short
        Dim Char_1 As String
        Dim I As Short
        For I = 0 To Temp - 1
            Char_1 = Mid(StrIn, J, 1)
            ' ascii -> Dec
            HexToDec(Char_1, H)
            J = J + 1
            Char_1 = Mid(StrIn, J, 1)
            ' ascii -> Dec
            HexToDec(Char_1, L)

            J = J + 1
            AscVal = H * 16 + L
            ByteOut(I) = AscVal
        Next I
    End Sub

    'ByteOut is BinOut
    'Procedure transfer Str to Bin
    Public Sub StrToBin2(ByRef StrIn As String, ByRef BinOut As String)
        Dim len1, Temp, J As Short
        len1 = Len(StrIn)
        J = 1
        ' 27->14 ,21->11
        Temp = len1 / 2

        Dim H, L As Short
        Dim Char_1 As String
        Dim I As Short
        Dim AscVal As Short
        For I = 0 To Temp - 1
            Char_1 = Mid(StrIn, J, 1)
            ' ascii -> Dec
            HexToDec(Char_1, H)
            J = J + 1
            Char_1 = Mid(StrIn, J, 1)
            ' ascii -> Dec
            HexToDec(Char_1, L)
            J = J + 1
            AscVal = H * 16 + L
            BinOut = BinOut & Chr(AscVal)
        Next I
    End Sub


    Public Sub StrHexToCharCode(ByRef StrIn As String, ByRef StrChar As String)
        Dim len1, Temp, J As Short
        len1 = Len(StrIn)
        J = 1
        ' 27->14 ,21->11
        Temp = len1 / 2
        Dim H, L As Short
        Dim Char_1 As String
        Dim I As Short
        Dim AscVal As Short
        For I = 0 To Temp - 1
            Char_1 = Mid(StrIn, J, 1)
            ' ascii -> Dec
            HexToDec(Char_1, H)
            J = J + 1
            Char_1 = Mid(StrIn, J, 1)
            ' ascii -> Dec
            HexToDec(Char_1, L)
            J = J + 1
            AscVal = H * 16 + L

            StrChar = StrChar & Chr(AscVal)
        Next I
    End Sub

    ''' <summary>
    ''' Hex letters of either case map to 10-15. Any other input goes through Val: digits give their
    ''' value, and "" or a non-numeric character gives 0.
    ''' </summary>
    Public Sub HexToDec(ByRef iHex As String, ByRef oDec As Short)
        Select Case iHex
            Case "A", "a" : oDec = 10
            Case "B", "b" : oDec = 11
            Case "C", "c" : oDec = 12
            Case "D", "d" : oDec = 13
            Case "E", "e" : oDec = 14
            Case "F", "f" : oDec = 15
            Case Else : oDec = Val(iHex)
        End Select
    End Sub

    ''' <summary>
    ''' Takes only the characters at odd positions 1, 3, 5 and so on. It splits each ASCII code into
    ''' tens and units and appends each part times ten as text: "1" (49) appends "4090". pin2_len
    ''' grows by 2 per character even when more text is added.
    ''' </summary>
    Public Sub pinx(ByVal pin As String, ByVal pin_len As Integer, ByRef pin2 As String, ByRef pin2_len As Integer)
        Dim i, ch, first_digit, second_digit As Short

        For i = 1 To pin_len Step 2
            ch = Asc(Mid(pin, i, 1)) ' Convert character to ascii value

            first_digit = ch \ 10
            second_digit = ch Mod 10
            pin2 = pin2 & (first_digit * 10) & (second_digit * 10)
            pin2_len = pin2_len + 2
        Next i
    End Sub
    ''' <summary>
    ''' Hex is not padded, so codes below 16 give one digit. Character 10 followed by "A" yields
    ''' "A41", which cannot be split back into pairs.
    ''' </summary>
    Public Sub StrToHexStr(ByRef StrIn As String, ByRef HexOut As String)
        Dim len1, J, N As Short
        Dim Char_1 As String
        len1 = Len(StrIn)

        For J = 1 To len1
            Char_1 = Mid(StrIn, J, 1)
            N = Asc(Char_1)
            HexOut = HexOut & Hex(N)
        Next J

    End Sub

End Module
