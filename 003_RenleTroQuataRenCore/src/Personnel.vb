''' <summary>
''' No member sets Order or Name, so the serializer writes these fields alphabetically under
''' their field names. Renaming a field changes the wire contract.
''' </summary>
<Serializable()> _
<System.Runtime.Serialization.DataContract> _
Public Class Personnel
    ''' <summary>
    ''' Sets nothing, so strings start as Nothing, numbers as 0 and dates as Date.MinValue; Clone
    ''' relies on this constructor and fills every field afterwards.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Field-by-field copy that must list the same fields as Clone. The fields are strings,
    ''' dates and numbers, so the copy shares no mutable state. A Nothing value throws.
    ''' </summary>
    Public Sub New(ByVal value As Personnel)
        ' Fields are copied in declaration order, grouped as tag data, person data and company, so
        ' a missing line is easy to spot against the field list below.
        Me.RecID = value.RecID
        Me.BadgeType = value.BadgeType
        Me.TagEPC = value.TagEPC
        Me.TagTID = value.TagTID
        Me.TagInitDate = value.TagInitDate
        ' The temporary tag trio is copied independently of the main tag trio; one set being
        ' filled says nothing about the other.
        Me.TempTagEPC = value.TempTagEPC
        Me.TempTagTID = value.TempTagTID
        Me.TempTagInitDate = value.TempTagInitDate

        Me.FirstName = value.FirstName
        Me.LastName = value.LastName
        Me.Status = value.Status
        Me.TimeStamp = value.TimeStamp
        Me.OnSite = value.OnSite
        Me.GateScanTime = value.GateScanTime
        Me.SentToCloud = value.SentToCloud

        Me.CompanyName = value.CompanyName
    End Sub

    ''' <summary>
    ''' RecID and BadgeType are plain Integers with no validation, so any value, including 0 or a
    ''' negative, round-trips unchanged.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public RecID As Integer
    <System.Runtime.Serialization.DataMember()> Public BadgeType As Integer
    <System.Runtime.Serialization.DataMember()> Public TagEPC As String
    <System.Runtime.Serialization.DataMember()> Public TagTID As String
    ''' <summary>
    ''' An unset date serializes as Date.MinValue rather than being left out, since the field is a
    ''' value type.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public TagInitDate As Date
    <System.Runtime.Serialization.DataMember()> Public TempTagEPC As String
    <System.Runtime.Serialization.DataMember()> Public TempTagTID As String
    <System.Runtime.Serialization.DataMember()> Public TempTagInitDate As Date

    <System.Runtime.Serialization.DataMember()> Public FirstName As String
    <System.Runtime.Serialization.DataMember()> Public LastName As String
    <System.Runtime.Serialization.DataMember()> Public Status As String

    <System.Runtime.Serialization.DataMember()> Public TimeStamp As DateTime
    ''' <summary>
    ''' OnSite and SentToCloud are Short rather than Boolean, so values other than 0 and 1 are
    ''' stored and serialized unchanged.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public OnSite As Short
    ''' <summary>
    ''' GateScanTime and TimeStamp are independent; nothing here keeps one later than the other or
    ''' updates either.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public GateScanTime As DateTime
    <System.Runtime.Serialization.DataMember()> Public SentToCloud As Short

    ''' <summary>
    ''' CompanyName comes last in declaration, but with no Order set it sorts between BadgeType and
    ''' FirstName when serialized.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public CompanyName As String

    ''' <summary>
    ''' Keep in step with the copy constructor when a field is added.
    ''' </summary>
    Public Function Clone() As Personnel
        ' Gives the same result as New Personnel(Me) through a separate list of assignments; a
        ' field added to one but not the other would silently be left at its default in that copy.
        Return New Personnel() With {
            .RecID = Me.RecID,
            .BadgeType = Me.BadgeType,
            .TagEPC = Me.TagEPC,
            .TagTID = Me.TagTID,
            .TagInitDate = Me.TagInitDate,
            .TempTagEPC = Me.TempTagEPC,
            .TempTagTID = Me.TempTagTID,
            .TempTagInitDate = Me.TempTagInitDate,
            .FirstName = Me.FirstName,
            .LastName = Me.LastName,
            .Status = Me.Status,
            .TimeStamp = Me.TimeStamp,
            .OnSite = Me.OnSite,
            .GateScanTime = Me.GateScanTime,
            .SentToCloud = Me.SentToCloud,
            .CompanyName = Me.CompanyName
        }
    End Function

    ''' <summary>
    ''' Numbers and dates go through ToString with the current culture, so the text differs between
    ''' machines; the separator is " - " with doubled spaces before the last three values, and
    ''' because values may contain " - " themselves the output cannot be reliably split back into
    ''' fields.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Sixteen placeholders, 0 to 15, match the sixteen arguments. A new field needs both;
        ' a placeholder with no argument throws FormatException. Nothing strings format as
        ' empty.
        Return String.Format("{0} - {1} - {2} - {3} - {4} - {5} - {6} - {7} - {8} - {9} - {10} - {11} - {12}  - {13}  - {14}  - {15} ", Me.RecID.ToString,
                                                                                                                                        Me.BadgeType.ToString,
                                                                                                                                        Me.TagEPC,
                                                                                                                                        Me.TagTID,
                                                                                                                                        Me.TagInitDate.ToString,
                                                                                                                                        Me.TempTagEPC,
                                                                                                                                        Me.TempTagTID,
                                                                                                                                        Me.TempTagInitDate.ToString,
                                                                                                                                        Me.FirstName,
                                                                                                                                        Me.LastName,
                                                                                                                                        Me.Status,
                                                                                                                                        Me.TimeStamp.ToString,
                                                                                                                                        Me.OnSite.ToString,
                                                                                                                                        Me.GateScanTime.ToString,
                                                                                                                                        Me.SentToCloud.ToString,
                                                                                                                                        Me.CompanyName
                                                                                                                                        )
    End Function
End Class
