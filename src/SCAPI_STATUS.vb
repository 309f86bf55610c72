''' <summary>
''' Defines numeric return and status codes for the smart-card library calls and turns them into
''' readable messages. A call's return code rc names the layer that failed: SCAPI, SCard,
''' BioCardAPI, SAS or APC. The status value carries the detail. error_msg and error_text share the
''' same Select on rc and build the same text; the first shows it in a message box and the second
''' returns it. For the SCAPI and SAS layers they look up the status through GetSCAPIErrText or
''' GetSASErrText. Any status these lookups do not list comes back as "UNKNOWN ERROR". No state is
''' shared between the routines.
''' </summary>
Module SCAPI_STATUS

    ''' <summary>
    ''' These values are matched against rc, never against status. Zero means success and each
    ''' negative value names a failing layer. SCAPI_BRC100T_FAILED (-4) has no case of its own in
    ''' error_msg or error_text, so it gets the generic " : error : " text.
    ''' </summary>
    Public Const SCAPI_SUCCESS As Short = 0
    Public Const SCAPI_FAILED As Short = -1
    Public Const SCAPI_SCARD_FAILED As Short = -2
    Public Const SCAPI_BIOCARDAPI_FAILED As Short = -3
    Public Const SCAPI_BRC100T_FAILED As Short = -4
    Public Const SAS_FAILED As Short = -5
    Public Const APC_FAILED As Short = -9


    '// SCAPI_STATUS_*** : ERROR return from SCAPI (SCAPI_FAILED) - 1000-3999
    Public Const SCAPI_STATUS_INCORRECT_PIN As Short = 1001 '// For : VerifyPin
    Public Const SCAPI_STATUS_PIN_CURRENTLY_BLOCKED As Short = 1002 '// For : VerifyPin
    Public Const SCAPI_STATUS_NO_PERMIT_FROM_CARD_HOLDER As Short = 1003 '// For : VerifyPin*  (*for Biometric only)
    Public Const SCAPI_STATUS_NOT_FP_AUTHORIZE As Short = 1004 '// For : VerifyPin (PIN2 type is not Fingerprint)
    Public Const SCAPI_STATUS_NOT_PIN_AUTHORIZE As Short = 1005 '// For : VerifyPin (PIN2 type is Fingerprint)
    Public Const SCAPI_STATUS_AUTHENTICATION_FAILED As Short = 1011
    Public Const SCAPI_STATUS_KEY_CURRENTLY_BLOCKED As Short = 1012
    Public Const SCAPI_STATUS_NO_PERMISSION As Short = 1022
    Public Const SCAPI_STATUS_SECURITY_STATUS_NOT_SATISFIED As Short = 1023
    Public Const SCAPI_STATUS_CONDITION_NOT_SATISFIED As Short = 1024
    Public Const SCAPI_STATUS_APPLICATION_NOT_EXIST As Short = 1101
    Public Const SCAPI_STATUS_APPLICATION_INVALIDATED As Short = 1102
    Public Const SCAPI_STATUS_SAME_OR_UNKNOWN_OR_INAPPROPIATE_STATUS As Short = 1103
    Public Const SCAPI_STATUS_FUNCTION_NOT_SUPPORT As Short = 1201
    Public Const SCAPI_STATUS_INPUT_INCORRECT As Short = 1202
    Public Const SCAPI_STATUS_WRONG_OPTION As Short = 1203
    Public Const SCAPI_STATUS_REFERENCE_DATA_INVALID As Short = 1211
    Public Const SCAPI_STATUS_REFERENCE_DATA_NOT_FOUND As Short = 1212
    Public Const SCAPI_STATUS_CARD_LOCKED As Short = 1501
    Public Const SCAPI_STATUS_IDCARD_INTERNAL_ERROR As Short = 1998
    Public Const SCAPI_STATUS_IDCARD_UNKNOWN_ERROR As Short = 1999
    Public Const SCAPI_STATUS_UNKNOWN_READER As Short = 2001
    Public Const SCAPI_STATUS_NO_CARD_PRESENT As Short = 2002
    Public Const SCAPI_STATUS_READER_NOT_OPEN_YET As Short = 2003
    Public Const SCAPI_STATUS_UNKNOWN_CARD_TYPE As Short = 2004
    Public Const SCAPI_STATUS_SYSTEM_CANCELLED As Short = 3001
    Public Const SCAPI_STATUS_COMMUNICATION_ERROR As Short = 3002
    'Next 2 : for chip type = P60 only
    Public Const SCAPI_STATUS_CID_NOT_FOUND As Short = 3011 '             : Wrong CID
    Public Const SCAPI_STATUS_ENCODING_ERROR As Short = 3012 '// Coming from sign algorithm of SAM
    Public Const SCAPI_STATUS_ENCODING_UNKNOWN_ERROR As Short = 3099 '// Coming from sign algorithm of SAM
    '================================================================================================================================================
    'BioCardAPI Errors
    Public Const BIOCARDAPI_STATUS_INTERNAL_ERROR As Short = 8001
    Public Const BIOCARDAPI_STATUS_INVALID_DATA As Short = 8002
    Public Const BIOCARDAPI_STATUS_FP_READER_ERROR As Short = 8003 'Communication code err
    Public Const BIOCARDAPI_STATUS_FIRMWARE_ERROR As Short = 8004 'Communication code error
    Public Const BIOCARDAPI_STATUS_PCSC_ERROR As Short = 8005
    Public Const BIOCARDAPI_STATUS_UNKNOWN_ERROR As Short = 8099
    '================================================================================================================================================
    'COMMON ERRORS
    Public Const SCAPI_STATUS_NO_LICENSE_MANAGER As Short = 9001

    ''' <summary>
    ''' Every hex literal here stays below &amp;H7FFF, so each one fits in a positive Short;
    ''' &amp;H6F02 is 28418. GetSASErrText compares them against the widened Integer status.
    ''' </summary>
    Public Const SW_WRONG_ALGORITHM As Short = &H6F02 '// &h6f02 = &d28418
    Public Const SW_WRONG_RANDOM As Short = &H6F03
    Public Const SW_WRONG_SAM_TYPE As Short = &H6F04
    Public Const SW_SEED_LOCKED As Short = &H6F05
    Public Const SW_SEED_NOT_LOCKED As Short = &H6F06
    Public Const SW_RANDOM_NOT_AVAILABLE As Short = &H6F07
    Public Const SW_NOT_AVAILABLE As Short = &H6F08
    Public Const SW_NOT_SUPPORTED As Short = &H6F09
    Public Const SW_KEY_NOT_AVAILABLE As Short = &H6F0A
    Public Const SW_KEY_INCORRECT As Short = &H6F0B
    Public Const SW_GEN_PKI_KEY_FAILED As Short = &H6F0C
    Public Const SW_SIGN_FAILED As Short = &H6F0D
    Public Const SW_VERIFY_FAILED As Short = &H6F0E
    Public Const SW_NOT_MATCH As Short = &H6F0F
    Public Const SW_LOADFILE_NOT_AVAILABLE As Short = &H6F10
    Public Const SW_INSTALL_NOT_AVAILABLE As Short = &H6F11
    Public Const SW_APP_NOT_AVAILABLE As Short = &H6F12 '// &h6f12 = &d28434
    Public Const SW_ALGO_NOT_AVAILABLE As Short = &H6F13
    Public Const SW_PIN_NOT_AVAILABLE As Short = &H6F1A
    Public Const SW_CARD_NOT_SUPPORTED As Short = &H6F20
    Public Const SW_NOT_ENABLED As Short = &H6F99
    '//---------------------------------------------------------------------------
    Public Const SW_SERVICE_NOT_AVAILABLE As Short = &H6AF1
    Public Const SW_SERVICE_NOT_SUPPORTED As Short = &H6AF2
    Public Const SW_SERVICE_NOT_ENABLED As Short = &H6AF3
    Public Const SW_SERVICE_NOT_AUTHENTICATED As Short = &H6AF4

    ''' <summary>
    ''' &amp;H1001 is 4097, not 1001, so it cannot be mistaken for SCAPI_STATUS_INCORRECT_PIN. The
    ''' two families are also told apart by rc before any lookup.
    ''' </summary>
    Public Const SAS_STATUS_REQUEST_FAILED As Short = &H1001                 'new
    Public Const SAS_STATUS_INVALID_MESSAGE As Short = &H1002                'new
    Public Const SAS_STATUS_ALGO_NOT_AVAILABLE As Short = &H1004             'new
    Public Const SAS_STATUS_AUTHEN_FAILED As Short = &H1010                  'old = &H6AFC

    ''' <summary>
    ''' A plain Select lookup used only for rc = SCAPI_FAILED. The Integer status is compared to the
    ''' Short constants after widening. The Space(100) start value is replaced on every path,
    ''' including Case Else.
    ''' </summary>
    Public Function GetSCAPIErrText(ByVal status As Integer) As String
        Dim error_text As String = Space(100)
        Select Case (status)
            '// SCAPI ERROR - 1000 - 3999 : coming from ERROR return from SCAPI : SCAPI_FAILED

            Case SCAPI_STATUS_INCORRECT_PIN : error_text = "PIN INCORRECT" '                  1001 //For : VerifyPin

            Case SCAPI_STATUS_PIN_CURRENTLY_BLOCKED : error_text = "PIN CURRENTLY BLOCKED" '               1002 //For: VerifyPin

            Case SCAPI_STATUS_NO_PERMIT_FROM_CARD_HOLDER : error_text = "NO PERMISSION FROM CARD HOLDER" '           1003 // For : VerifyPin*  (* for Biometric only)

            Case SCAPI_STATUS_NOT_FP_AUTHORIZE : error_text = "CURRENTLY PIN2 AUTHORIZE IS NOT FINGER PRINT" '   1004
            Case SCAPI_STATUS_NOT_PIN_AUTHORIZE : error_text = "CURRENTLY PIN2 AUTHORIZE IS NOT NUMBERIC" '      1005

            Case SCAPI_STATUS_AUTHENTICATION_FAILED : error_text = "AUTHENTICATE FAILED" '                            1011

            Case SCAPI_STATUS_KEY_CURRENTLY_BLOCKED : error_text = "KEY CURRENTLY BLOCKED" '                          1012

            Case SCAPI_STATUS_NO_PERMISSION : error_text = "NO PERMISSION" '                                  1022

            Case SCAPI_STATUS_SECURITY_STATUS_NOT_SATISFIED : error_text = "SECURITY STATUS NOT SATISFIED" '          1023

            Case SCAPI_STATUS_CONDITION_NOT_SATISFIED : error_text = "CONDITION NOT SATISFIED" '                      1024

            Case SCAPI_STATUS_APPLICATION_NOT_EXIST : error_text = "APPLICATION NOT EXIST" '                       1101

            Case SCAPI_STATUS_APPLICATION_INVALIDATED : error_text = "APPLICATION INVALID" '                       1102

            Case SCAPI_STATUS_SAME_OR_UNKNOWN_OR_INAPPROPIATE_STATUS : error_text = "INAPPROPIATE STATUS" '             1103

            Case SCAPI_STATUS_FUNCTION_NOT_SUPPORT : error_text = "FUNCTION NOT SUPPORT" '                     1201

            Case SCAPI_STATUS_INPUT_INCORRECT : error_text = "INPUT INCORRECT" '                             1202

            Case SCAPI_STATUS_WRONG_OPTION : error_text = "WRONG OPTION" '                              1203

            Case SCAPI_STATUS_REFERENCE_DATA_INVALID : error_text = "REFERENCE DATA INVALID" '                       1211

            Case SCAPI_STATUS_REFERENCE_DATA_NOT_FOUND : error_text = "REFERENCE DATA NOT FOUND" '                     1212

            Case SCAPI_STATUS_CARD_LOCKED : error_text = "CARD IS LOCKED" '                                 1501 // Origin : &H6283

            Case SCAPI_STATUS_IDCARD_INTERNAL_ERROR : error_text = "IDCARD INTERNAL ERROR" '                        1998

            Case SCAPI_STATUS_IDCARD_UNKNOWN_ERROR : error_text = "IDCARD UNKNOWN ERROR" '                         1999

            Case SCAPI_STATUS_UNKNOWN_READER : error_text = "UNKNOWN READER" '                                2001

            Case SCAPI_STATUS_NO_CARD_PRESENT : error_text = "NO CARD PRESENT" '                               2002

            Case SCAPI_STATUS_READER_NOT_OPEN_YET : error_text = "READER NOT OPEN" '                              2003

            Case SCAPI_STATUS_UNKNOWN_CARD_TYPE : error_text = "UNKNOWN CARD TYPE" '                             2004


                '// *******************************************************************************************
                '// These 2 errors coming from SCAPI, only by BRC-500 client library
            Case SCAPI_STATUS_SYSTEM_CANCELLED : error_text = "SYSTEM CANCELLED" '                               3001


            Case SCAPI_STATUS_COMMUNICATION_ERROR : error_text = "COMMUNICATION ERROR" '                           3002


            ' The license code is kept in this table even though it falls outside the 1000-3999
            ' band.
            Case SCAPI_STATUS_NO_LICENSE_MANAGER : error_text = "NO LICENSE MANAGER" '                           9001

            ' This case also catches SCAPI codes declared above without a text of their own, such
            ' as 3011 or 1501's neighbours.
            Case Else : error_text = "UNKNOWN ERROR"
        End Select

        Return error_text
    End Function

    ''' <summary>
    ''' Covers both the SW_ card status words and the SAS_STATUS_ codes in one Select.
    ''' SW_ALGO_NOT_AVAILABLE and SAS_STATUS_ALGO_NOT_AVAILABLE give the same text.
    ''' </summary>
    Public Function GetSASErrText(ByVal status As Integer) As String
        Dim error_text As String = Space(100)
        Select Case status
            'SAS
            Case SW_WRONG_ALGORITHM : error_text = "WRONG ALGORITHM"
            Case SW_WRONG_RANDOM : error_text = "WRONG RANDOM"
            Case SW_WRONG_SAM_TYPE : error_text = "WRONG SAM TYPE"
            Case SW_SEED_LOCKED : error_text = "SEED LOCKED"
            Case SW_SEED_NOT_LOCKED : error_text = "SEED NOT LOCKED"
            Case SW_RANDOM_NOT_AVAILABLE : error_text = "RANDOM NOT AVAILABLE"
            Case SW_NOT_AVAILABLE : error_text = "NOT AVAILABLE"
            Case SW_NOT_SUPPORTED : error_text = "NOT SUPPORTED"
            Case SW_KEY_NOT_AVAILABLE : error_text = "KEY NOT AVAILABLE"
            Case SW_KEY_INCORRECT : error_text = "KEY INCORRECT"
            Case SW_GEN_PKI_KEY_FAILED : error_text = "GEN PKI KEY FAILED"
            Case SW_SIGN_FAILED : error_text = "PKI SIGN FAILED"
            Case SW_VERIFY_FAILED : error_text = "PKI VERIFY FAILED"
            Case SW_NOT_MATCH : error_text = "NOT MATCH"
            Case SW_LOADFILE_NOT_AVAILABLE : error_text = "LOADFILE NOT AVAILABLE"
            Case SW_INSTALL_NOT_AVAILABLE : error_text = "INSTALL NOT AVAILABLE"
            Case SW_APP_NOT_AVAILABLE : error_text = "APP NOT AVAILABLE"
            Case SW_ALGO_NOT_AVAILABLE : error_text = "ALGORITHM NOT AVAILABLE"
            Case SW_PIN_NOT_AVAILABLE : error_text = "PIN NOT AVAILABLE"
            Case SW_CARD_NOT_SUPPORTED : error_text = "CARD NOT SUPPORTED"
            Case SW_NOT_ENABLED : error_text = "NOT ENABLED"

                'SAS STATUS

            Case SAS_STATUS_REQUEST_FAILED : error_text = "REQUEST FAILED"
            Case SAS_STATUS_INVALID_MESSAGE : error_text = "INVALID MESSAGE"
            Case SAS_STATUS_ALGO_NOT_AVAILABLE : error_text = "ALGORITHM NOT AVAILABLE"
            Case SAS_STATUS_AUTHEN_FAILED : error_text = "USER AUTHENTICATE FAILED"
            Case Else
                error_text = "UNKNOWN ERROR"
        End Select
        Return error_text
    End Function
    ''' <summary>
    ''' Shows a modal MsgBox that blocks until dismissed. Its branches and wording must stay the
    ''' same as error_text below, which builds identical strings without showing them.
    ''' </summary>
    Public Sub error_msg(ByVal function_name As String, ByVal rc As Short, ByVal status As Integer)

        Select Case rc

            Case SCAPI_FAILED
                MsgBox(function_name + " : SCAPI error : " + GetSCAPIErrText(status))

            Case SCAPI_SCARD_FAILED
                ' Hex takes the Integer as two's complement: status 255 prints "0xFF" and status
                ' -1 prints "0xFFFFFFFF".
                MsgBox(function_name + " : SCard error : 0x" + Hex(status))

            Case SCAPI_BIOCARDAPI_FAILED
                ' The BioCardAPI and APC branches have no text table, so the raw status is joined
                ' with & as a decimal number.
                MsgBox(function_name + " : BioCardAPI error : " & status)

            Case SAS_FAILED
                MsgBox(function_name + " : SAS error : " + GetSASErrText(status))

            Case APC_FAILED
                MsgBox(function_name + " : APC error : " & status)
            Case Else
                ' This branch also takes rc values that have no case, such as -4 or SCAPI_SUCCESS,
                ' and shows the raw decimal status.
                MsgBox(function_name + " : error : " & status)

        End Select


    End Sub
    ''' <summary>
    ''' Returns the same message error_msg would show, for callers that log or display it
    ''' themselves. If function_name is empty, the text starts with " : ".
    ''' </summary>
    Public Function error_text(ByVal function_name As String, ByVal rc As Short, ByVal status As Integer) As String
        Dim err_txt As String = ""
        Select Case rc

            Case SCAPI_FAILED
                err_txt = function_name + " : SCAPI error : " + GetSCAPIErrText(status)

            Case SCAPI_SCARD_FAILED
                err_txt = function_name + " : SCard error : 0x" + Hex(status)

            Case SCAPI_BIOCARDAPI_FAILED
                err_txt = function_name + " : BioCardAPI error : " & status

            Case SAS_FAILED
                err_txt = function_name + " : SAS error : " + GetSASErrText(status)

            Case APC_FAILED
                err_txt = function_name + " : APC error : " & status

            Case Else
                err_txt = function_name + " : error : " & status

        End Select
        Return err_txt
    End Function

End Module
