Imports System.IO
Imports Xunit
Imports WindowsApp1.SCAPI_COM
Imports WindowsApp1.SCAPI_OPE
Imports WindowsApp1.SCAPI_STATUS

''' <summary>The reader wrappers of SCAPI.vb over the stand-in of scapi_ope.dll.</summary>
Public Class ScapiTests
    Implements IDisposable

    ''' <summary>
    ''' One reader file is shared by the tests. Each key=value line sets what a reader call sees.
    ''' The value under "A000000054480001.0" is the block's content, 18 characters long.
    ''' </summary>
    Private Const CARD As String = "readers=Desk Reader 1;Thai ID Reader 2" & vbLf &
        "atr=3B6800000073C84013009000" & vbLf & "card_type=22" & vbLf &
        "applets=A000000054480001,A000000084060002" & vbLf &
        "version=01.02" & vbLf & "state=8" & vbLf & "authorize=1" & vbLf & "laser_number=ME0-1234567-89" & vbLf &
        "pin=1234" & vbLf & "entered_pin=1234" & vbLf & "pin_tries=3" & vbLf &
        "A000000054480001.0=0001NAME1234567890"

    ''' <summary>Writes the reader and card that the stand-in reads, key=value a line.</summary>
    Private Shared Sub use_reader(ByVal text As String)
        ' Each call writes a new temporary file and points SCAPI_READER_FILE at it, so the reader
        ' calls that follow see that card.
        Dim file_name = Path.GetTempFileName()
        File.WriteAllText(file_name, text)
        Environment.SetEnvironmentVariable("SCAPI_READER_FILE", file_name)
    End Sub

    ''' <summary>
    ''' xUnit makes a new instance for each test and disposes it afterwards, so a reader left open
    ''' by one test is closed before the next.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        close_reader()
    End Sub

    <Fact>
    Public Sub Card_session_reads_what_the_card_holds()
        use_reader(CARD)
        Dim readers As String() = Nothing, err As Integer, card_type As Integer
        Assert.Equal(SCAPI_SUCCESS, List_Reader(readers, err))
        Assert.Equal({"Desk Reader 1", "Thai ID Reader 2"}, readers)

        ' The card type is read from the card_type line, and m_atr holds the atr line as given.
        Assert.Equal(SCAPI_SUCCESS, Open_Reader(readers(1), card_type, err))
        Assert.Equal(CARD_GXP_PROR3, card_type)
        Assert.Equal("3B6800000073C84013009000", m_atr)
        Assert.Equal(SCAPI_SUCCESS, Select_Applet(MOI_AID, err))

        ' The output strings are space-filled to their full sizes first. The laser number comes
        ' back padded, which is why it is trimmed before the comparison.
        Dim version = Space(APPLET_VERSION_SIZE), laser = Space(LASER_ID_SIZE), state As Integer, authorize As Integer
        Assert.Equal(SCAPI_SUCCESS, GetInfo_ADM(card_type, version, state, authorize, laser, err))
        Assert.Equal({"01.02", "ME0-1234567-89"}, {version, laser.Trim})
        Assert.Equal({APPLET_STATE_OPERATIONAL, AUTHORIZE_PIN}, {CShort(state), CShort(authorize)})

        Dim tries As Integer
        Assert.Equal(SCAPI_SUCCESS, Verify_PIN(card_type, PIN_ID_1, SHARE_DATA_NONE, tries, err))
        Assert.Equal(3, tries)

        Dim data = Space(8)
        ' Reading 8 characters from offset 4 skips the leading "0001" and gives "NAME1234".
        Assert.Equal(SCAPI_SUCCESS, Read_Data(card_type, DATA_BLOCK_MOI_1, 4, 8, data, err))
        Assert.Equal("NAME1234", data)

        ' Once the reader is closed, the same read fails, and err turns into READER NOT OPEN.
        close_reader()
        Assert.Equal(SCAPI_FAILED, Read_Data(card_type, DATA_BLOCK_MOI_1, 0, 4, data, err))
        Assert.Equal("Read_Data : SCAPI error : READER NOT OPEN", error_text("Read_Data", SCAPI_FAILED, err))
    End Sub

    <Fact>
    Public Sub Reader_errors_come_back_as_their_words()
        Dim err As Integer, card_type As Integer, tries As Integer
        use_reader(CARD)
        ' Only the reader names on the readers line are accepted.
        Dim rc = Open_Reader("Other Reader", card_type, err)
        Assert.Equal("Open_Reader : SCAPI error : UNKNOWN READER", error_text("Open_Reader", rc, err))

        ' Renaming the atr key leaves the reader with no card in it.
        use_reader(CARD.Replace("atr=", "no_atr="))
        rc = Open_Reader("Desk Reader 1", card_type, err)
        Assert.Equal("Open_Reader : SCAPI error : NO CARD PRESENT", error_text("Open_Reader", rc, err))

        rc = Select_Applet(NHSO_AID, err)
        Assert.Equal("Select_Applet : SCAPI error : APPLICATION NOT EXIST", error_text("Select_Applet", rc, err))
        Dim data = Space(4)
        ' No applet is selected here, because selecting NHSO failed, so the read is refused.
        rc = Read_Data(card_type, DATA_BLOCK_MOI_1, 0, 4, data, err)
        Assert.Equal("Read_Data : SCAPI error : CONDITION NOT SATISFIED", error_text("Read_Data", rc, err))
        Select_Applet(MOI_AID, err)
        ' The block value has 18 characters, so a read starting at offset 18 starts at its end and
        ' is rejected.
        rc = Read_Data(card_type, DATA_BLOCK_MOI_1, 18, 4, data, err)
        Assert.Equal("Read_Data : SCAPI error : INPUT INCORRECT", error_text("Read_Data", rc, err))

        ' A wrong entered PIN costs one try, taking tries from 3 to 2.
        use_reader(CARD.Replace("entered_pin=1234", "entered_pin=4321"))
        rc = Verify_PIN(card_type, PIN_ID_1, SHARE_DATA_NONE, tries, err)
        Assert.Equal("Verify_PIN : SCAPI error : PIN INCORRECT", error_text("Verify_PIN", rc, err))
        Assert.Equal(2, tries)

        ' With no tries left, verification reports the PIN as blocked, whatever PIN is entered.
        use_reader(CARD.Replace("pin_tries=3", "pin_tries=0"))
        rc = Verify_PIN(card_type, PIN_ID_1, SHARE_DATA_NONE, tries, err)
        Assert.Equal("Verify_PIN : SCAPI error : PIN CURRENTLY BLOCKED", error_text("Verify_PIN", rc, err))
    End Sub

    <Fact>
    Public Sub Licence_is_never_there()
        ' check_license reports no licence.
        Assert.False(check_license())
    End Sub

End Class
