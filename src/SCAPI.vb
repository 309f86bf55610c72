' Wraps a native smart-card library through Declare statements and exposes wrapper functions that
' return the library's return code and copy its detailed status into a ByRef err_code. In the
' first module, List_Reader parses the reader list, and Open_Reader opens a reader, reads the card
' status and stores the answer-to-reset text in the shared m_atr. Select_Applet turns a hex AID
' string into bytes for the library. In the second module, the wrappers query applet information,
' verify a PIN and read data blocks. String arguments act as buffers that the library writes into,
' so each one is filled with spaces to a fixed length before the call.
Imports System.Runtime.InteropServices

Module SCAPI_COM
    '/***************** Global Variable ***************************/
    Public m_atr As String
    Public m_card_type As Integer
    Public m_share_data As Integer
    Public m_authorize As Integer


    Public Const CARD_UNKNOWN As Short = 20
    Public Const CARD_JCOP_20 As Short = 21
    Public Const CARD_GXP_PROR3 As Short = 22
    Public Const CARD_ST_DP66_A As Short = 23
    Public Const CARD_ST_DP66_B As Short = 24

    ''' <summary>
    ''' With no As clause, this constant is an Integer rather than a Short like its neighbours. The
    ''' value is the same.
    ''' </summary>
    Public Const CARD_JCOP_31_26 = 26
    Public Const CARD_JCOP_31_27 As Short = 27
    Public Const CARD_KONA26CC As Short = 28
    Public Const CARD_JCOP241R3 As Short = 29
    Public Const CARD_JTOP20IDv2 As Short = 30
    Public Const CARD_JTOP20IDv2L2 As Short = 31
    Public Const CARD_SAM_SRV As Short = 99

    Public Const MOI_AID = "A000000054480001"
    Public Const MOI5_AID = "A000000054480005"
    Public Const NHSO_AID = "A000000054480083"
    Public Const ADM_AID = "A000000084060002"
    Public Const BUFSIZE As Short = 5000
    Public Const APPLET_VERSION_SIZE As Short = 5
    Public Const LASER_ID_SIZE As Short = 33
    Public Const AID_BUFSIZE As Short = 33

    ''' <summary>
    ''' These are single-bit flags meant to be combined with Or. For example, DEBUG1 Or DEBUG2 Or
    ''' DEBUG8 is 1 + 2 + &amp;H80, which is 131.
    ''' </summary>
    Public Const DEBUG1 As Short = 1 'SCAPI:trace
    Public Const DEBUG2 As Short = 2 'SCAPI:APDU both side
    Public Const DEBUG3 As Short = &H4  'SCAPI:error message
    Public Const DEBUG4 As Short = &H8  'JCOP runtime
    Public Const DEBUG5 As Short = &H10  'JCOP applet
    Public Const DEBUG6 As Short = &H20   '15693 middleware
    Public Const DEBUG7 As Short = &H40   'COM level
    Public Const DEBUG8 As Short = &H80   'platform level

    '/***************** SCAPI Common ******************************/
    Declare Function LicenseManager Lib "scapi_ope.dll" (ByRef status As Integer) As Short
    Declare Function SetDebugOption Lib "scapi_ope.dll" (ByVal debug_level As Integer) As Short

    '/***************** SCAPI: Manager THAIChip Reader *****************/
    Declare Function ListReader Lib "scapi_ope.dll" (ByVal List_Reader As String, ByRef status As Integer) As Short
    Declare Function OpenReader Lib "scapi_ope.dll" (ByVal reader_name As String, ByRef status As Integer) As Short
    Declare Function CloseReader Lib "scapi_ope.dll" () As Short
    Declare Function GetCardStatus Lib "scapi_ope.dll" (ByVal atr As String, _
                                                        ByRef atrLen As Integer, _
                                                        ByVal timeOut As Integer, _
                                                        ByRef cardType As Integer, _
                                                        ByRef status As Integer) As Short
    ''' <summary>
    ''' aid is passed ByRef as a single Byte, so callers hand in the first element of an array and
    ''' the library receives that element's address.
    ''' </summary>
    Declare Function SelectApplet Lib "scapi_ope.dll" (ByRef aid As Byte, _
                                                       ByVal aid_size As Integer, _
                                                       ByRef status As Integer) As Short
    Declare Function GetCardInfo Lib "scapi_ope.dll" Alias "GetCardInfo" (ByVal card_sn As String, _
                                                                          ByVal chip As String, _
                                                                          ByVal os As String, _
                                                                          ByVal pre_perso As String, _
                                                                          ByVal perso As String, _
                                                                          ByRef status As Integer) As Short

    ''' <summary>
    ''' Uses a SetDebugOption call as a probe. It returns True only when the library answers 0. Any
    ''' exception, such as the DLL failing to load, is mapped to -1 and therefore gives False.
    ''' </summary>
    Public Function check_license() As Boolean
        Dim err_code As Integer = 0
        Dim ret As Short = 0

        Try
            ret = SetDebugOption(DEBUG1)
        Catch ex As Exception
            ret = -1
        End Try

        If (ret = 0) Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' The library fills a 1000-character buffer with entries, each a two-digit decimal length
    ''' followed by that many characters. For example, "04abcd03xyz" yields "abcd" and then "xyz".
    ''' </summary>
    Public Function List_Reader(ByRef reader_list As String(), ByRef err_code As Integer) As Short
        Dim status As Integer = 0
        Dim ret As Short = 0
        Dim res As New List(Of String)

        Dim reader As New String(" "c, 1000)
        ' This turns on trace, APDU and platform-level output (value 131) before every listing.
        ' Open_Reader sets the same option.
        SetDebugOption(DEBUG1 Or DEBUG2 Or DEBUG8)

        ret = ListReader(reader, status)
        If (ret <> SCAPI_SUCCESS) Then
            err_code = status
            Return ret
        End If

        ' Trim strips the unused space padding, so an empty list leaves an empty string and the
        ' loop never runs.
        reader = reader.Trim

        While (reader <> "")
            Try
                ' The two-character prefix is converted implicitly to Integer. A non-numeric
                ' prefix or a length running past the end throws. The Catch then ends the loop,
                ' and the names already parsed are kept.
                Dim read_len As Integer = reader.Substring(0, 2)
                res.Add(reader.Substring(2, read_len))
                ' This skips the two prefix characters plus the name just taken, so the next
                ' iteration starts at the next prefix.
                reader = reader.Substring(read_len + 2)
            Catch ex As Exception
                reader = ""
            End Try
        End While

        reader_list = res.ToArray
        Return ret

    End Function

    ''' <summary>
    ''' Runs three library calls in sequence: open, card status, card info. On the first two
    ''' failures it returns early with that call's status in err_code. The third call's status is
    ''' always copied out.
    ''' </summary>
    Public Function Open_Reader(ByVal reader_name As String, ByRef card_type As Integer, ByRef err_code As Integer) As Short

        Dim status As Integer = 0
        Dim ret As Short = 0
        Dim com_buf As String
        Dim buflen As Integer
        Dim time_out As Integer
        Dim card_sn As String
        Dim chip As String
        Dim os As String
        Dim pre_perso As String
        Dim perso As String

        SetDebugOption(DEBUG1 Or DEBUG2 Or DEBUG8)

        ret = OpenReader(reader_name, status)
        If (ret <> SCAPI_SUCCESS) Then
            err_code = status
            Return ret
        End If
        ' buflen goes in as the buffer capacity. It is passed ByRef, so the library can report
        ' back through it.
        buflen = 100
        com_buf = Space(buflen)

        time_out = 200

        ' card_type is the caller's own ByRef variable, so the detected card type is written
        ' straight back to the caller.
        ret = GetCardStatus(com_buf, buflen, time_out, card_type, status)
        If (ret <> SCAPI_SUCCESS) Then
            err_code = status
            Return ret
        End If

        ' This trims the padding that remains after the library's text.
        m_atr = Trim(com_buf)

        card_sn = New String(" "c, 1000)
        chip = New String(" "c, 1000)
        os = New String(" "c, 1000)
        pre_perso = New String(" "c, 1000)
        perso = New String(" "c, 1000)
        ' Each info buffer is given 1000 characters of room. The return code and status of this
        ' call become the function's result.
        ret = GetCardInfo(card_sn, chip, os, pre_perso, perso, status)
        err_code = status

        Return ret
    End Function

    ''' <summary>
    ''' The hex string has two characters per byte. Len / 2 is a Double converted to Integer with
    ''' banker's rounding, so 16 characters give 8 and 15 characters (7.5) give 8.
    ''' </summary>
    Public Function Select_Applet(ByVal aid_s As String, ByRef err_code As Integer) As Short
        Dim ret As Short = 0
        Dim status As Integer = 0
        Dim aid() As Byte = {}
        Dim aid_len As Integer = Len(aid_s) / 2

        ' aid starts empty, so aid(0) on the next line exists only after StrToBin has filled the
        ' array.
        StrToBin(aid_s, aid)
        ret = SelectApplet(aid(0), aid_len, status)
        err_code = status
        Return ret
    End Function

    ''' <summary>
    ''' Ignores the library's return code.
    ''' </summary>
    Public Sub close_reader()
        CloseReader()
    End Sub

End Module
Module SCAPI_OPE
    '/***************** SCAPI: Manage Applet Status ********************/
    Public Const APPLET_STATE_ADMINISTRATOR As Short = &H4
    Public Const APPLET_STATE_OPERATIONAL As Short = &H8
    Public Const APPLET_STATE_LOCKED As Short = &H80

    Public Const AUTH_STATUS_AUTHENTICATED As Short = &H1
    Public Const AUTH_STATUS_NOT_AUTHENTICATE As Short = &H0

    Public Const PIN_ID_1 As Short = &H0
    Public Const PIN_ID_2 As Short = &H1
    ''' <summary>
    ''' This is &amp;H20, which is 32.
    ''' </summary>
    Public Const pin_size As Short = &H20

    Public Const AUTHORIZE_FP As Short = &H0
    Public Const AUTHORIZE_PIN As Short = &H1

    Public Const VERIFY_PIN_STT_PASS As Short = &H1
    ''' <summary>
    ''' The S suffix makes &amp;HFFFF a Short literal, so the value is -1.
    ''' </summary>
    Public Const VERIFY_PIN_STT_FAILED As Short = &HFFFFS


    Public Const DATA_BLOCK_MOI_1 As Short = &H0
    Public Const DATA_BLOCK_MOI_2 As Short = &H1
    Public Const DATA_BLOCK_MOI_3 As Short = &H2
    ''' <summary>
    ''' The health block IDs reuse the same numeric values (0 and 1) as the first two MOI blocks.
    ''' The block ID alone therefore does not say which applet it refers to.
    ''' </summary>
    Public Const DATA_BLOCK_HTH_1 As Short = &H0
    Public Const DATA_BLOCK_HTH_2 As Short = &H1

    Public Const SHARE_DATA_NONE As Short = &H0
    ''' <summary>
    ''' Without a type, &amp;H8000 is the Integer 32768. That value would not fit in a Short.
    ''' </summary>
    Public Const SHARE_DATA_MOI = &H8000
    Public Const SHARE_DATA_HTH As Short = &H4000
    Public Const SHARE_DATA_NON_MOI As Short = &H1
    ''' <summary>
    ''' Also untyped: the Integer 65535, not the Short -1.
    ''' </summary>
    Public Const SHARE_DATA_CHANGE_PIN = &HFFFF


    Public Const REQ_TYPE_NORMAL As Short = &H0
    Public Const REQ_TYPE_3DES As Short = &H1
    Public Const REQ_TYPE_RSA As Short = &H2
    Public Const REQ_MODE_ENCRYPT As Short = &H0
    Public Const REQ_MODE_DECRYPT As Short = &H1

    Public Const MATCH_STATUS_NOT_MATCH As Short = &H0
    Public Const MATCH_STATUS_MATCH As Short = &H1
    Public Const MATCH_STATUS_MATCHED As Short = &H2
    ''' <summary>
    ''' This is a plain decimal 150, unlike the hex flags around it.
    ''' </summary>
    Public Const MATCH_STATUS_BLOCK_SIZE As Short = 150

    '/***************** SCAPI: Manage Applet Status ********************/
    Declare Function GetInfoADM Lib "scapi_ope.dll" (ByVal version As String, _
                                                     ByRef state As Integer, _
                                                     ByRef authorize As Integer, _
                                                     ByVal laser_number As String, _
                                                     ByRef status As Integer) As Short

    Declare Function GetInfoACM Lib "scapi_ope.dll" (ByVal version As String, _
                                                     ByRef auth_status As Integer, _
                                                     ByRef status As Integer) As Short


    ''' <summary>
    ''' share_data comes back through a string buffer here. VerifyPIN, by contrast, takes share data
    ''' as an Integer.
    ''' </summary>
    Declare Function GetInfoTemplate Lib "scapi_ope.dll" (ByVal version As String, _
                                                          ByRef state As Integer, _
                                                          ByVal share_data As String, _
                                                          ByRef status As Integer) As Short

    '/***************** SCAPI: Authorize ********************/
    Declare Function VerifyPIN Lib "scapi_ope.dll" (ByVal pin_id As Integer, _
                                                    ByVal share_data As Integer, _
                                                    ByRef try_remain As Integer, _
                                                    ByRef status As Integer) As Short

    '/***************** SCAPI: Access Data *****************************/
    Declare Function ReadData Lib "scapi_ope.dll" (ByVal block_id As Integer, _
                                                   ByVal offset As Integer, _
                                                   ByVal data_size As Integer, _
                                                   ByVal data_buf As String, _
                                                   ByRef status As Integer) As Short
    '/***************** SCAPI: Cryptography ********************************/
    Declare Function GetMatchStatus Lib "scapi_ope.dll" (ByVal req_type As Integer, _
                                                         ByVal req_mode As Integer, _
                                                         ByVal in_buf As String, _
                                                         ByVal in_size As Integer, _
                                                         ByVal out_buf As String, _
                                                         ByRef out_size As Integer, _
                                                         ByRef match_stt As Integer, _
                                                         ByRef status As Integer) As Short

    Declare Function SwitchAuthorize Lib "scapi_ope.dll" (ByRef status As Integer) As Short

    ''' <summary>
    ''' pin_len is passed by value, while dpin_len is passed ByRef, so the library can report back
    ''' through it.
    ''' </summary>
    Declare Function DerivePIN Lib "scapi_ope.dll" (ByVal pin As String, _
                                                    ByVal pin_len As Integer, _
                                                    ByVal dpin As String, _
                                                    ByRef dpin_len As Integer) As Short

    '/***************** Wapper Function *****************************************/
    Public Function GetInfo_ADM(ByVal card_type As Integer, ByRef version As String, ByRef state As Integer, ByRef authorize As Integer, ByRef laser_number As String, ByRef err_code As Integer) As Short
        Dim ret As Short = 0
        Dim status As Integer = 0

        '/***************** ADMINISTRATOR GXP-R3 *************************/

        ret = GetInfoADM(version, state, authorize, laser_number, status)
        err_code = status

        Return ret
    End Function
    ''' <summary>
    ''' version is passed unchanged as a buffer for the library to fill. auth_status and err_code
    ''' receive values straight from the native call.
    ''' </summary>
    Public Function GetInfo_ACM(ByVal card_type As Integer, ByRef version As String, ByRef auth_status As Integer, ByRef err_code As Integer) As Short
        Dim ret As Short = 0
        Dim status As Integer = 0

        ret = GetInfoACM(version, auth_status, status)
        err_code = status

        Return ret
    End Function
    ''' <summary>
    ''' version and share_data are passed through as caller-sized buffers. state and err_code come
    ''' back from the native call.
    ''' </summary>
    Public Function GetInfo_Template(ByVal card_type As Integer, ByRef version As String, ByRef state As Integer, ByRef share_data As String, _
                                   ByRef err_code As Integer) As Short

        Dim ret As Short = 0
        Dim status As Integer = 0

        ret = GetInfoTemplate(version, state, share_data, status)
        err_code = status

        Return ret
    End Function


    ''' <summary>
    ''' The remaining try count is collected in a local and then copied to try_remain. The copy
    ''' happens whether the call succeeds or fails.
    ''' </summary>
    Public Function Verify_PIN(ByVal card_type As Integer, ByVal pin_id As Integer, ByVal share_data As Integer, _
                                   ByRef try_remain As Integer, ByRef err_code As Integer) As Short

        Dim ret As Short = 0
        Dim status As Integer = 0
        Dim remain As Integer = 0

        ret = VerifyPIN(pin_id, share_data, remain, status)
        try_remain = remain
        err_code = status

        Return ret
    End Function

    ''' <summary>
    ''' block_id, offset and data_size go to the library unchanged. The data is written into the
    ''' caller's dataBuf, which therefore needs room for data_size characters.
    ''' </summary>
    Public Function Read_Data(ByVal card_type As Integer, ByVal block_id As Integer, ByVal offset As Integer, _
                                           ByVal data_size As Integer, ByRef dataBuf As String, ByRef err_code As Integer) As Short

        Dim ret As Short = 0
        Dim status As Integer = 0

        ret = ReadData(block_id, offset, data_size, dataBuf, status)
        err_code = status

        Return ret
    End Function


End Module
