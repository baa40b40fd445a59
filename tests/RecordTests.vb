Imports log_viewer

''' <summary>
''' The three record bodies of a log, built here byte by byte and read by their classes.
''' </summary>
Public Class RecordTests

    ''' <summary>
    ''' Copies the first len bytes of BitConverter's 8-byte result, which are the low-order bytes on
    ''' a little-endian machine. A negative value keeps its two's-complement form, so -880 in two
    ''' bytes reads back as a signed short.
    ''' </summary>
    Private Shared Sub Put(ByVal d As Byte(), ByVal pos As Integer, ByVal value As Long, ByVal len As Integer)
        Array.Copy(BitConverter.GetBytes(value), 0, d, pos, len)
    End Sub

    <Fact>
    Public Sub HeaderBodyIsReadIntoItsFields()
        ' d(76) gives 77 bytes, the exact length BuildData demands. Bytes 43 to 76 stay zero and
        ' are never read.
        Dim d(76) As Byte
        Put(d, 0, 1773306900, 4)
        ' Raw bytes, not text: SBytesToStr turns them into the serial string checked below.
        Dim serial As Byte() = {26, 10, 2, 0, 2, 6, 0, 0, 0, 1}
        serial.CopyTo(d, 4)
        Put(d, 14, 70001, 4)
        d(18) = 5
        Text.Encoding.ASCII.GetBytes("E2000").CopyTo(d, 19)
        ' The trailing blanks here, and the NUL padding after the first firmware field, are
        ' trimmed by BuildData.
        Text.Encoding.ASCII.GetBytes("3.12  ").CopyTo(d, 35)

        Dim h As New HeaderData
        Assert.Equal(0, h.BuildData(d))
        Assert.Equal(1773306900L, h.Data)
        Assert.Equal("QA20260001", h.AC_SerialNumber)
        Assert.Equal(70001L, h.AC_TotCicli)
        Assert.Equal(5, CInt(h.CicloCorrente))
        Assert.Equal("E2000", h.FW_SERIES)
        Assert.Equal("3.12", h.FW_RELEASE)
    End Sub

    <Fact>
    Public Sub StdlinBodyIsReadIntoItsFields()
        ' 43 bytes: the wrong-length test below shows that 42 is rejected.
        Dim d(42) As Byte
        Put(d, 0, 1773306910, 4)
        Put(d, 4, 98000, 4)
        Put(d, 8, 13430, 2)
        Put(d, 14, -880, 2)
        Put(d, 16, 2300, 2)
        ' Bytes 28 and 29 become the step and substep that GetNome turns into a phase name.
        d(28) = 20
        d(29) = 1
        Put(d, 30, 1012, 2)
        d(36) = &HC0
        d(39) = &H40
        d(40) = &H1

        Dim st As New StdlinData
        Assert.Equal(0, st.BuildData(d))
        Assert.Equal(1773306910L, st.Data)
        Assert.Equal(98000L, st.TimeLeft)
        Assert.Equal(13430, st.T1)
        Assert.Equal(CShort(-880), st.P1)
        Assert.Equal(2300, st.Vrete)
        Assert.Equal("VACUUM 1", New FaseCiclo().GetNome(st.UB_CycleStep, st.UB_CycleSubStep))
        Assert.Equal(1012, st.Allarme)
        Assert.Equal({1, 1, 0, 1, 0}, {st.Status_Switch_Magnet, st.Status_Switch_Door, st.Status_Switch_Lockin, st.Out_OUT24_EV1, st.Out_OUT24_EV2})
        ' Byte 39 holds outputs F to A from bit 7 down.
        Assert.Equal({0, 1, 0}, {st.Out_OUT230_F, st.Out_OUT230_E, st.Out_OUT230_D})
    End Sub

    <Fact>
    Public Sub SignatureChecksumDecidesWhetherItIsValid()
        Dim d(9) As Byte
        Text.Encoding.ASCII.GetBytes("M.ROSSI").CopyTo(d, 0)
        ' The checksum is the byte sum of the name plus "SIGNED". Unused name bytes are zero and
        ' add nothing.
        Dim somma As Integer = 0
        For Each b As Byte In Text.Encoding.ASCII.GetBytes("M.ROSSISIGNED")
            somma += b
        Next
        Put(d, 8, somma, 2)

        Dim sign As New SignedData
        Assert.Equal(0, sign.BuildData(d))
        Assert.Equal("M.ROSSI", sign.strSigner)
        Assert.True(sign.ControlloCRC())

        ' A checksum one off with the same name must fail.
        Put(d, 8, somma + 1, 2)
        sign.BuildData(d)
        Assert.False(sign.ControlloCRC())
    End Sub

    <Fact>
    Public Sub BodyOfTheWrongLengthLeavesTheFieldsUntouched()
        Dim h As New HeaderData
        Dim st As New StdlinData
        Dim sign As New SignedData
        ' Each body is one byte off its expected size. It is filled with 7s so that any field
        ' written would differ from its default.
        Assert.Equal(-1, h.BuildData(Enumerable.Repeat(CByte(7), 78).ToArray()))
        Assert.Equal(-1, st.BuildData(Enumerable.Repeat(CByte(7), 42).ToArray()))
        Assert.Equal(-1, sign.BuildData(Enumerable.Repeat(CByte(7), 11).ToArray()))
        Assert.Equal({0L, 0L, 0L}, {h.Data, st.Data, CLng(sign.CRC)})
        Assert.Equal({"", ""}, {h.AC_SerialNumber, sign.strSigner})
    End Sub

End Class
