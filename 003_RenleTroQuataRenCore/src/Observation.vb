Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Serialization
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.RFID.EPCglobal.TDS
''' <summary>
''' RFID Observation capture on RFID read
''' </summary>
''' <remarks>Not Xml serializable directly because of the optional properties where
''' a type that is not String would be Nothing if it could not be serialized.
''' Unless intentionally accessed as a string, use the EPCEncoding TagId property.</remarks>
<Serializable,DataContract()> Public Class Observation
    ''' <summary>
    ''' No constructor here sets this and Clone does not copy it, so it stays 0 until assigned.
    ''' </summary>
    <DataMember(IsRequired:=True, Order:=0)> Public RecordId As Long
    ''' <summary>
    ''' When the observation was made in zone time when OD version, UTC otherwise. This property supplants Timestamp.
    ''' </summary>
    <DataMember(IsRequired:=True, Order:=1)> Public ObservationTime As DateTime
    ''' <summary>
    ''' The serialized ehexadecimal form of the tag
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=2)> Public SerializedTID As String
    <DataMember(IsRequired:=True, Order:=3)> Public HN As String
    <DataMember(IsRequired:=False, Order:=4)> Public Location As String
    <DataMember(IsRequired:=False, Order:=5)> Public Status As String
    ''' <summary>
    ''' Name of the station or device that generated the observation
    ''' </summary>
    ''' <remarks>Replacement for the String of Location</remarks>
    <DataMember(IsRequired:=True, Order:=6)> Public StationName As String
    ''' <summary>
    ''' The ID of the portal apparatus in the station or device that generated the observation
    ''' </summary>
    ''' <remarks>Multiple portals are possible in the same Station</remarks>
    <DataMember(IsRequired:=False, Order:=7)> Public Portal As String       'Replaces EquipNum
    <DataMember(IsRequired:=True, Order:=8)> Public Antenna As Integer
    <DataMember(IsRequired:=True, Order:=9)> Public ObsType As ObservationType
    ''' <summary>
    ''' The User who observed the observation or an empty string if there was no personal interaction.
    ''' </summary>
    ''' <value>Verified valid user</value>
    ''' <returns>Verified valid user</returns>
    ''' <remarks>This must be a user in the UserAccount table of the database</remarks>
    <DataMember(IsRequired:=False, Order:=10)> Public UserId As String
    <DataMember(IsRequired:=False, Order:=11)> Public ErrorCode As Integer
    <DataMember(IsRequired:=False, Order:=12)> Public Code1 As String
    ''' <summary>
    ''' Parsable RFID string
    ''' </summary>
    ''' <remarks>This is the TagId's serialized value</remarks>
    <DataMember(IsRequired:=True, Order:=2)>
    Public Property EPCData As String
        Get
            Return mEPCData
        End Get
        Set(value As String)
            ' An empty or Nothing value clears both the string and the parsed tag, so EPCData
            ' reads back as Nothing rather than an empty string.
            If Not String.IsNullOrEmpty(value) Then
                ' Cleared first. Me.TagId is passed ByRef below, so TryParse starts from
                ' Nothing instead of the previous tag.
                Me.TagId = Nothing
                ' VB writes a ByRef property back through its setter after the call. The TagId
                ' setter then overwrites mEPCData with the full hex string.
                EPCEncodingFactory.TryParse(value, Me.TagId)
                ' Must follow the parse so that the stored text is the caller's own, not the
                ' re-encoded hex form.
                mEPCData = value
            Else
                mEPCData = Nothing
                mTagId = Nothing
            End If
        End Set
    End Property
    Protected mEPCData As String
    ''' <summary>
    ''' Setting a tag keeps mEPCData in step as its full hex string. Nothing clears both.
    ''' </summary>
    <XmlIgnore> Public Property TagId As EPCEncoding
        Get
            Return mTagId
        End Get
        Set(value As EPCEncoding)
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
    ''' RFID Tag ID (EPC)
    ''' </summary>
    ''' <remarks>Populated from EPCData upon load or when EPCData is set.</remarks>
    Protected mTagId As EPCEncoding
    <XmlElement("TagId")> Protected Property XmlTagId As String
        Get
            Return mTagId.ToString
        End Get
        Set(value As String)
            ' Only the parsed tag is replaced. Unlike the TagId setter, this leaves mEPCData
            ' as it was.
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
            ' Falls back to the raw string, so data that did not parse still displays.
            If Not mTagId Is Nothing Then
                Return mTagId.GetTagUriString()
            Else
                Return mEPCData
            End If
        End Get
    End Property
    ''' <summary>
    ''' From Visibility on, these numbers differ from RFIDTagReadInfo.ObservationType
    ''' (Visibility is 3 here, 2 there). Convert between the two enums through the short codes,
    ''' not by integer cast. DataContract serialization writes member names, so renaming a
    ''' member changes the wire form.
    ''' </summary>
    Public Enum ObservationType As Integer
        Unknown = 0
        Initialize = 1
        Reprint = 2
        Visibility = 3
        PortalVisibility = 4
        Deactivate = 5
        ItemRetrieved = 6
        ItemMoved = 7
        ItemAdded = 8
        ItemLoaded = 9
        ItemUnloaded = 10
        ItemLoadedError = 11
        ItemUnloadedError = 12
        MasterCylinder = 13
        LoadLoggedOff = 14
        TagVerificationPrinted = 15
    End Enum
    ''' <summary>
    ''' Unknown and any undefined value give "?", which SetObsType maps back to Unknown. Every
    ''' other code round-trips.
    ''' </summary>
    Public Shared Function ObservationTypeToString(ObsType As ObservationType) As String
        Dim sValue As String
        Select Case ObsType
            Case ObservationType.Initialize
                sValue = "I"
            Case ObservationType.Reprint
                sValue = "R"
            Case ObservationType.Visibility
                sValue = "V"
            Case ObservationType.PortalVisibility
                sValue = "PV"
            Case ObservationType.Deactivate
                sValue = "DE"
            Case ObservationType.ItemRetrieved
                sValue = "IR"
            Case ObservationType.ItemMoved
                sValue = "IM"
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
            Case Else
                sValue = "?"
        End Select
        Return sValue
    End Function
    ''' <summary>
    ''' String representation of ObsType
    ''' </summary>
    Public ReadOnly Property ObsTypeAsString As String
        Get
            Dim sVal As String = ObservationTypeToString(ObsType)
            If Not sVal Is Nothing Then
                Return sVal
            Else
                Return "?"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Inverse of ObservationTypeToString. Any code not listed, including "?" and Nothing, sets
    ''' Unknown.
    ''' </summary>
    Public Sub SetObsType(value As String)
        Select Case value
            Case "I"
                ObsType = ObservationType.Initialize
            Case "R"
                ObsType = ObservationType.Reprint
            Case "V"
                ObsType = ObservationType.Visibility
            Case "PV"
                ObsType = ObservationType.PortalVisibility
            Case "DE"
                ObsType = ObservationType.Deactivate
            Case "IR"
                ObsType = ObservationType.ItemRetrieved
            Case "IM"
                ObsType = ObservationType.ItemMoved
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
            Case Else
                ObsType = ObservationType.Unknown
        End Select
    End Sub
    Public Sub New()

    End Sub
    ''' <summary>
    ''' EPCData goes through its property setter and is parsed. RecordId is left at 0.
    ''' </summary>
    Public Sub New(Timestamp As DateTime, EPCData As String, TagTID As String, HN As String, Location As String,
                   Status As String, StnName As String, Portal As Integer, Antenna As Integer, ObsType As ObservationType,
                   UserId As String, ErrorCode As Integer, Code1 As String)
        Me.ObservationTime = Timestamp
        Me.EPCData = EPCData
        Me.SerializedTID = TagTID
        Me.HN = HN
        Me.Location = Location
        Me.Status = Status
        Me.StationName = StnName
        ' Portal arrives as an Integer and is stored as text: 3 becomes "3", and 0 becomes "0"
        ' rather than an empty string.
        Me.Portal = CStr(Portal)
        Me.Antenna = Antenna
        Me.ObsType = ObsType
        Me.UserId = UserId
        Me.ErrorCode = ErrorCode
        Me.Code1 = Code1
    End Sub
    Public Sub New(Timestamp As DateTime, EPCData As EPCEncoding, TagTID As String, HN As String, StationName As String,
                   Portal As Integer, Antenna As Integer, ObsType As ObservationType, ErrorCode As Integer)
        ' EPCData must not be Nothing, because it is dereferenced before the chained call
        ' runs. Location, Status, UserId and Code1 become empty strings.
        Me.New(Timestamp, EPCData.GetHexStringFull, TagTID, HN, String.Empty, String.Empty, StationName, Portal, Antenna, ObsType,
               String.Empty, ErrorCode, String.Empty)
        ' Replaces whatever the hex string parsed to with the given instance, and resets
        ' mEPCData from it.
        Me.TagId = EPCData
    End Sub
    ''' <summary>
    ''' Construct an observation where not all data is typically proviced
    ''' </summary>
    Public Sub New(Timestamp As DateTime, EPCData As EPCEncoding, StationName As String, Antenna As Integer, ObsType As ObservationType, ErrorCode As Integer)
        ' Unlike the overload above, TagId is left as whatever parsing the hex string
        ' produced. HN and the TID are empty, and Portal becomes "0".
        Me.New(Timestamp, EPCData.GetHexStringFull, String.Empty, String.Empty, String.Empty, String.Empty, StationName, 0, Antenna, ObsType,
               String.Empty, ErrorCode, String.Empty)
    End Sub
    Public Function Clone() As Observation
        ' Initialize a new Observation object to the values of the existing one
        Dim newObservation As New Observation()
        newObservation.ObservationTime = Me.ObservationTime
        ' This copies past the EPCData setter, so the copy's TagId stays Nothing. Its
        ' TagAsString shows the raw string until EPCData or TagId is set.
        newObservation.mEPCData = Me.mEPCData
        newObservation.SerializedTID = Me.SerializedTID
        newObservation.HN = Me.HN
        newObservation.Location = Me.Location
        newObservation.Status = Me.Status
        newObservation.StationName = Me.StationName
        newObservation.Portal = Me.Portal
        newObservation.Antenna = Me.Antenna
        newObservation.ObsType = Me.ObsType
        newObservation.UserId = Me.UserId
        newObservation.ErrorCode = Me.ErrorCode
        newObservation.Code1 = Me.Code1

        ' Return the new Observation object
        Return newObservation
    End Function
    ''' <summary>
    ''' String representation of the attributes of the observation
    ''' </summary>
    Public Overrides Function ToString() As String
        ' ObsType is written by its enum name, for example ItemMoved, not by its short code.
        Return String.Format("{0}, {1}, {2}, {3}, {4}, {5}, {6}, {7}, {8}, {9}, {10}, {11}, {12})",
                                            Me.ObservationTime.ToString, Me.EPCData,
                                            Me.SerializedTID, Me.HN, Me.Location,
                                            Me.Status, Me.StationName, Me.Portal,
                                            Me.Antenna.ToString, Me.ObsType.ToString, Me.UserId,
                                            Me.ErrorCode.ToString, Me.Code1)
    End Function
End Class
