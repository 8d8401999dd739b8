' Tests of the QuataRen96 tag library (001): factory conversions, tag URIs, TryConvert* rejections, validation.
Public Class QuataRen96Tests

    ''' <summary>
    ''' Each call builds a fresh tag, so tests that change fields on their copy never affect one
    ''' another or the reference tag used in Equals checks.
    ''' </summary>
    Private Shared Function NewTag() As QuataRen96
        Return New QuataRen96(QuataRen96.FilterValues.Pallet, "A0000000047", QuataRen96.TagType.TagType2, QuataRen96.Plant.Plant_3)
    End Function

    <Fact>
    Public Sub FieldsConvertToHexAndBackThroughRegisteredFactory()
        QuataRen96Factory.Register()
        Dim tag As QuataRen96 = NewTag()
        Dim hex As String = tag.GetHexStringFull()
        ' The full hex string begins with the protocol-control word as four hex digits followed by
        ' a dot, which is why the raw URI below is built from everything after position 5.
        Assert.Equal("310A.", hex.Substring(0, 5))

        Dim fromHex As QuataRen96 = QuataRen96.TryConvertTagHexToQuataRen96(hex)
        Assert.True(tag.Equals(fromHex))
        Assert.Equal("A0000000047", fromHex.HN)
        Assert.Equal(QuataRen96.FilterValues.Pallet, fromHex.FilterValue)
        Assert.Equal(QuataRen96.TagType.TagType2, fromHex.Tag_Type)
        Assert.Equal(QuataRen96.Plant.Plant_3, fromHex.PlantNum)
        Assert.Equal(QuataRen96.NapexID.NapexID, fromHex.Napex_ID)

        ' Seven words: index 0 holds the protocol-control word and indexes 1 to 6 hold the six EPC
        ' data words, the layout the single-array overload needs.
        Dim words(6) As UShort
        words(0) = tag.ProtocolControl
        tag.GetEPCData().CopyTo(words, 1)
        Assert.True(tag.Equals(QuataRen96.TryConvertTagDataToQuataRen96(words)))
        Assert.True(tag.Equals(QuataRen96.TryConvertRawURItoQuataRen96("urn:epc:raw:96.x0A.x" & hex.Substring(5))))
    End Sub

    <Fact>
    Public Sub TagUriLongAndShortFormsParse()
        ' The short form drops the "urn:napex:tag:" prefix, and both forms must decode to the same
        ' fields as NewTag.
        Dim longForm As QuataRen96 = QuataRen96.ParseTagEncodingURI("urn:napex:tag:quataren-96:2.6044.002.03.A.0000000047")
        Dim shortForm As QuataRen96 = QuataRen96.ParseTagEncodingURI("quataren-96:2.6044.002.03.A.0000000047")
        Assert.True(NewTag().Equals(longForm))
        Assert.True(NewTag().Equals(shortForm))
        Assert.True(QuataRen96Factory.Instance.IsValidTagEncoding("urn:napex:tag:quataren-96:2.6044.002.03.A.0000000047"))
        Assert.Equal("urn:napex:tag:quataren-96:2.6044.002.03.A.0000000047", NewTag().GetTagUriString())
        ' The decoded string must parse back to an equal tag, so GetDecodedString and
        ' ParseTagEncodingURI have to stay in step.
        Assert.True(NewTag().Equals(QuataRen96.ParseTagEncodingURI(NewTag().GetDecodedString())))

        ' A shortened final section makes the parse throw, whereas the Try variant below reports
        ' failure by returning False.
        Assert.Throws(Of EPCUriInvalidException)(Function() QuataRen96.ParseTagEncodingURI("urn:napex:tag:quataren-96:2.6044.002.03.A.47"))
        Dim t As QuataRen96 = NewTag()
        Assert.False(QuataRen96.TryParseTagEncodingURI("quataren-96:9.6044.002.03.A.0000000047", t))
        ' On failure the ByRef argument is overwritten with Nothing, even though it held a valid
        ' tag before the call.
        Assert.Null(t)
    End Sub

    <Fact>
    Public Sub TryConvertGivesNothingForWrongLengthsAndBadInput()
        QuataRen96Factory.Register()
        Dim tag As QuataRen96 = NewTag()
        Dim data As UShort() = tag.GetEPCData()
        Dim hex As String = tag.GetHexStringFull()

        Assert.Null(QuataRen96.TryConvertTagDataToQuataRen96(Nothing))
        Assert.Null(QuataRen96.TryConvertTagDataToQuataRen96(data))                              ' 6 words, PC missing
        ' The two-argument overload takes the protocol-control word separately but still needs six
        ' data words, so five are rejected.
        Assert.Null(QuataRen96.TryConvertTagDataToQuataRen96(tag.ProtocolControl, New UShort(4) {}))
        Assert.Null(QuataRen96.TryConvertTagDataToQuataRen96(CUShort(&H310B), data))            ' AFI 0B: filter 3 not accepted
        Assert.Null(QuataRen96.TryConvertTagDataToQuataRen96(CUShort(&H300A), data))            ' toggle bit clear
        Dim badHN1 As UShort() = tag.GetEPCData()
        ' The mask &HF00F keeps the outer nibbles of word 3, and '#' (&H23) shifted left by 4
        ' gives &H0230, which fills the middle byte with a character an HN may not hold.
        badHN1(3) = CUShort((badHN1(3) And &HF00F) Or (AscW("#"c) << 4))                           ' HN 1 byte "#"
        Assert.Null(QuataRen96Factory.Instance.Create(tag.ProtocolControl, badHN1))
        ' Empty input, non-hex digits, and a string one word (four hex digits) short all give
        ' Nothing rather than an exception.
        Assert.Null(QuataRen96.TryConvertTagHexToQuataRen96(""))
        Assert.Null(QuataRen96.TryConvertTagHexToQuataRen96("310A.XYZ"))
        Assert.Null(QuataRen96.TryConvertTagHexToQuataRen96(hex.Substring(0, hex.Length - 4)))
        Assert.Null(QuataRen96.TryConvertRawURItoQuataRen96("urn:epc:raw:96.x0A.x12"))
        Assert.Null(QuataRen96.TryConvertRawURItoQuataRen96("quataren-96:2.6044.002.03.A.0000000047"))
    End Sub

    <Fact>
    Public Sub IsValidFalseForOutOfRangeFieldData()
        Assert.True(NewTag().IsValid())

        Dim wrongNapex As QuataRen96 = NewTag()
        ' The Napex_ID setter accepts an undefined enum value without throwing, unlike PlantNum,
        ' so only IsValid and the hex conversion reject it.
        wrongNapex.Napex_ID = CType(1234, QuataRen96.NapexID)
        Assert.False(wrongNapex.IsValid())
        QuataRen96Factory.Register()
        Assert.Null(QuataRen96.TryConvertTagHexToQuataRen96(wrongNapex.GetHexStringFull()))

        Dim zeroHN As QuataRen96 = NewTag()
        zeroHN.HN_2 = 0
        Assert.False(zeroHN.IsValid())

        Assert.Throws(Of EPCFieldOutOfRangeException)(Sub() NewTag().PlantNum = CType(64, QuataRen96.Plant))
        Assert.Throws(Of EPCFieldInvalidException)(Sub() NewTag().HN_1 = "#")
    End Sub

End Class
