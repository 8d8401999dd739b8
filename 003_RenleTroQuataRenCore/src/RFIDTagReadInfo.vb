Imports System.Runtime.Serialization
Imports RenleTro.RFID.EPCglobal
Imports System.Xml
Imports System.Xml.Serialization
Imports RenleTro.RFID.EPCglobal.TDS

''' <summary>
''' RFID obervation capture on RFID read result
''' </summary>
''' <remarks>Not Xml serializable directly because of the optional properties where
''' a type that is not String would be Nothing if it could not be serialized.
''' Unless intentionally accessed as a string, use the EPCEncoding TagId property.</remarks>
<Serializable,DataContract()> Public Class RFIDTagReadInfo

#Region "Properties"
    ''' <summary>
    ''' When the observation was made in zone time when OD version, UTC otherwise. This property supplants Timestamp.
    ''' </summary>
    <DataMember(IsRequired:=True, Order:=0)> Public ObservationTime As DateTime
    ''' <summary>
    ''' Parsable RFID tag in one of the EPC formats
    ''' </summary>
    ''' <remarks>This is the TagId's serialized value</remarks>
    <DataMember(IsRequired:=True, Order:=1)>
    Public Property EPCData As String
        Get
            Return mEPCData
        End Get
        Set(value As String)
            ' Same scheme as Observation.EPCData: an empty or Nothing value clears both
            ' fields.
            If Not String.IsNullOrEmpty(value) Then
                ' Cleared first so that TryParse, given Me.TagId ByRef, starts from Nothing
                ' rather than the previous tag.
                Me.TagId = Nothing
                ' The parsed result is written back through the TagId setter, which overwrites
                ' mEPCData with the hex form.
                EPCEncodingFactory.TryParse(value, Me.TagId)
                ' Restores the caller's own text. Moving this above the parse would lose that
                ' text.
                mEPCData = value
            Else
                mEPCData = Nothing
                mTagId = Nothing
            End If
        End Set
    End Property
    Protected mEPCData As String

    ''' <summary>
    ''' The serialized ehexadecimal form of the tag
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=2)> Public SerializedTID As String
    ''' <summary>
    ''' Name of the station or device that generated the observation
    ''' </summary>
    ''' <remarks>Replacement for the String of Location</remarks>
    <DataMember(IsRequired:=True, Order:=3)> Public StationName As String
    ''' <summary>
    ''' Optional here, though required in Observation.
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=4)> Public Antenna As Integer
    <DataMember(IsRequired:=True, Order:=5)> Public ObsType As ObservationType
    <DataMember(IsRequired:=False, Order:=6)> Public ErrorCode As Integer
    <DataMember(IsRequired:=False, Order:=7)> Public Code1 As String
    <DataMember(IsRequired:=False, Order:=8)> Public PalletId As ULong
    <DataMember(IsRequired:=False, Order:=9)> Public Type As String
    <DataMember(IsRequired:=False, Order:=10)> Public Status As String
    ''' <summary>
    ''' An Integer here, while Observation keeps Portal as a string.
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=11)> Public Portal As Integer
    <DataMember(IsRequired:=False, Order:=12)> Public HN As String
    <DataMember(IsRequired:=False, Order:=13)> Public Location As String
    <DataMember(IsRequired:=False, Order:=14)> Public UserId As String
    ''' <summary>
    ''' RFID Tag ID (EPC)
    ''' </summary>
    ''' <returns>Derived from EPCData</returns>
    <XmlIgnore> Public Property TagId As EPCEncoding
        Get
            Return mTagId
        End Get
        Set(value As EPCEncoding)
            ' A tag keeps mEPCData in step as its full hex string. Nothing clears both.
            If (Not value Is Nothing) Then
                mTagId = value
                mEPCData = mTagId.GetHexStringFull()
            Else
                mTagId = Nothing
                mEPCData = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' SGTIN96 tag if applicable
    ''' </summary>
    <XmlIgnore> Public ReadOnly Property SGTIN96Tag As SGTIN96
        Get
            ' Nothing when no tag has been parsed or when the tag is another encoding.
            Return TryCast(TagId, SGTIN96)
        End Get
    End Property
    ''' <summary>
    ''' The value of the GTIN (type 3) from the SGTIN96 tag if applicable
    ''' </summary>
    <XmlIgnore> Public ReadOnly Property GTINVal As ULong
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' RFID Tag ID (EPC)
    ''' </summary>
    ''' <remarks>Populated from EPCData upon load or when EPCData is set.</remarks>
    Protected mTagId As EPCEncoding
    <XmlElement("TagId")> Protected Property XmlTagId As String
        Get
            Return mTagId.ToString
        End Get
        Set(value As String)
            ' Replaces only the parsed tag and leaves mEPCData as it was.
            mTagId = Nothing
            EPCEncodingFactory.TryParse(value, mTagId)
        End Set
    End Property
    ''' <summary>
    ''' Display version of TagId
    ''' </summary>
    ''' <value>If TagId is populated, otherwise the EPCData property</value>
    Public ReadOnly Property TagAsString As String
        Get
            ' Falls back to the raw string so that input that did not parse still displays.
            If Not mTagId Is Nothing Then
                Return mTagId.GetTagUriString()
            Else
                Return mEPCData
            End If
        End Get
    End Property
#End Region

#Region "Observation Type Enumeration"
    ''' <summary>
    ''' From Visibility on, these values differ from Observation.ObservationType, and there is
    ''' no Reprint, so an "R" code maps to Unknown here. Convert between the two enums by code,
    ''' not by integer. DataContract serialization writes member names, so renames change the
    ''' wire form.
    ''' </summary>
    Public Enum ObservationType As Integer
        Unknown = 0
        Initialize = 1

        ''' <summary>
        ''' Seen on an inventory
        ''' </summary>
        ''' <remarks>Observed by RFID Inventory from an rmIDTagUpdate</remarks>
        Visibility = 2
        ''' <summary>
        ''' Seen on an inventory and was not known to be in Inventory
        ''' </summary>
        ''' <remarks>Observed by RFID Inventory from an rmIDTagUpdate</remarks>
        Visibility_New = 3
        ''' <summary>
        ''' Seen on an inventory but already known to be in Inventory
        ''' </summary>
        ''' <remarks>Observed by RFID Inventory from an rmIDTagUpdate</remarks>
        Visibility_Duplicate = 4
        PortalVisibility = 5
        Deactivate = 6

        ''' <summary>
        ''' Manually (Truck or Pallet) unloaded
        ''' </summary>
        ItemRetrieved = 7
        ''' <summary>
        ''' Manually (Truck or Pallet) unloaded
        ''' </summary>
        ItemRemoved = 8
        ''' <summary>
        ''' The item was added at some location
        ''' </summary>
        ItemAdded = 9
        ''' <summary>
        ''' Item was loaded on a pallet
        ''' </summary>
        ItemLoaded = 10
        ''' <summary>
        ''' Item was unloaded from a pallet
        ''' </summary>
        ItemUnloaded = 11
        ItemLoadedError = 12
        ItemUnloadedError = 13
        ItemBackordered = 14
    End Enum
    ''' <summary>
    ''' Convert an ObservationType enumeration to it's equivalent 1 to 3 character code
    ''' </summary>
    ''' <returns>1 to 3 character code</returns>
    Public Shared Function ObservationTypeToCode(ObsType As ObservationType) As String
        ' Codes run from one to three characters; ILE and IUE are three. Unknown and undefined
        ' values give "?".
        Dim sValue As String
        Select Case ObsType
            Case ObservationType.Initialize
                sValue = "I"
            Case ObservationType.Visibility
                sValue = "V"
            Case ObservationType.Visibility_New
                sValue = "VN"
            Case ObservationType.Visibility_Duplicate
                sValue = "VD"
            Case ObservationType.PortalVisibility
                sValue = "PV"
            Case ObservationType.Deactivate
                sValue = "DE"
            Case ObservationType.ItemRetrieved
                sValue = "IR"
            Case ObservationType.ItemRemoved
                sValue = "IX"
            Case ObservationType.ItemAdded
                sValue = "IA"
            Case ObservationType.ItemLoaded
                sValue = "IL"
            Case ObservationType.ItemUnloaded
                sValue = "IU"
            Case ObservationType.ItemLoadedError
                sValue = "ILE"
            Case ObservationType.ItemUnloadedError
                sValue = "IUE"
            Case ObservationType.ItemBackordered
                sValue = "IB"
            Case Else
                sValue = "?"
        End Select
        Return sValue
    End Function
    ''' <summary>
    ''' String representation of ObsType
    ''' </summary>
    Public ReadOnly Property ObsTypeAsCode As String
        Get
            Return ObservationTypeToCode(Me.ObsType)
        End Get
    End Property
    ''' <summary>
    ''' Populate ObsType from the string representation of the enumeration
    ''' </summary>
    Public Sub SetObsType(value As String)
        ' Inverse of ObservationTypeToCode. Any unlisted code, including "?" and Nothing, sets
        ' Unknown.
        Select Case value
            Case "I"
                Me.ObsType = ObservationType.Initialize
            Case "V"
                ObsType = ObservationType.Visibility
            Case "VN"
                ObsType = ObservationType.Visibility_New
            Case "VD"
                ObsType = ObservationType.Visibility_Duplicate
            Case "PV"
                ObsType = ObservationType.PortalVisibility
            Case "DE"
                ObsType = ObservationType.Deactivate
            Case "IR"
                ObsType = ObservationType.ItemRetrieved
            Case "IX"
                ObsType = ObservationType.ItemRemoved
            Case "IA"
                ObsType = ObservationType.ItemAdded
            Case "IL"
                ObsType = ObservationType.ItemLoaded
            Case "IU"
                ObsType = ObservationType.ItemUnloaded
            Case "ILE"
                ObsType = ObservationType.ItemLoadedError
            Case "IUE"
                ObsType = ObservationType.ItemUnloadedError
            Case "IB"
                ObsType = ObservationType.ItemBackordered
            Case Else
                ObsType = ObservationType.Unknown
        End Select
    End Sub
#End Region
#Region "Constructors"
    ''' <summary>
    ''' For Serialization only
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(Timestamp As DateTime, EPCData As String, TagTID As String, StnName As String, Antenna As Integer, ObsType As ObservationType,
                   ErrorCode As Integer, Code1 As String, PalletId As ULong, Type As String, Status As String, Portal As Integer)
        Me.ObservationTime = Timestamp
        ' Goes through the property setter, so the string is parsed into TagId.
        Me.EPCData = EPCData
        Me.SerializedTID = TagTID
        Me.StationName = StnName
        Me.Antenna = Antenna
        Me.ObsType = ObsType
        Me.ErrorCode = ErrorCode
        Me.Code1 = Code1
        Me.PalletId = PalletId
        Me.Type = Type
        Me.Status = Status
        Me.Portal = Portal
    End Sub
    ''' <summary>
    ''' Non-serialization constructor for in-memory observation
    ''' </summary>
    Public Sub New(Timestamp As DateTime, EPCData As EPCEncoding, TagTID As String, Antenna As Integer, ObsType As ObservationType)
        ' String.Empty makes the setter clear both fields, and the next line fills them from
        ' the given tag. A Nothing tag leaves both Nothing. StationName is empty.
        Me.New(Timestamp, String.Empty, TagTID, String.Empty, Antenna, ObsType, 0, String.Empty, 0UL, String.Empty, String.Empty, 0)
        Me.TagId = EPCData
    End Sub
    ''' <summary>
    ''' Construct an in-memory observation without a TID
    ''' </summary>
    Public Sub New(Timestamp As DateTime, EPCData As EPCEncoding, Antenna As Integer, ObsType As ObservationType)
        ' Chains with a Nothing TID.
        Me.New(Timestamp, EPCData, Nothing, Antenna, ObsType)
    End Sub
#End Region
End Class
