Imports System
Imports System.Runtime.Serialization
Imports System.Diagnostics

''' <summary>
''' Order restarts at 0 here because the serializer writes CoreMessage's members before this
''' class's own.
''' </summary>
<Serializable()> _
<DebuggerDisplay("{ToString(),nq}")> _
<DataContract> _
Public Class LabelPrint
   Inherits CoreMessage


   ''' <summary>
   ''' Leaves every field of this class at its default; Clone builds on it through an object
   ''' initializer and then overwrites all fifteen fields.
   ''' </summary>
   Public Sub New()
      MyBase.New()
   End Sub

   ''' <summary>
   ''' Builds an error reply: only the base error state is set, so the label fields stay 0, False,
   ''' Nothing or Date.MinValue, and a reader must check the error before using them.
   ''' </summary>
   Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
      MyBase.New(ErrCode, ErrMsg)

   End Sub

   ''' <summary>
   ''' Implicitly runs CoreMessage's parameterless constructor, so CurrentTime is now and ErrCode
   ''' is Success. TimeStamp is taken as given, not stamped.
   ''' </summary>
   Public Sub New(ByVal RecId As Int64,
                  ByVal AssetId As String,
                  ByVal AssetType As Short,
                  ByVal LabelField1Val As String,
                  ByVal LabelField2Val As String,
                  ByVal LabelField3Val As String,
                  ByVal LabelField4Val As String,
                  ByVal LabelField5Val As String,
                  ByVal LabelField6Val As String,
                  ByVal PrinterIPAddr As String,
                  ByVal Printlabel As Boolean,
                  ByVal ReprintLabel As Boolean,
                  ByVal QtyToPrint As Integer,
                  ByVal OrigPrintDte As DateTime,
                  ByVal TimeStamp As DateTime)
      ' Each field shares its parameter's name, and VB ignores case, so Me is what picks the
      ' field; dropping it would assign the parameter to itself and leave the field unset.
      Me.RecordId = RecId
      Me.AssetId = AssetId
      Me.AssetType = AssetType
      Me.LabelField1Val = LabelField1Val
      Me.LabelField2Val = LabelField2Val
      Me.LabelField3Val = LabelField3Val
      Me.LabelField4Val = LabelField4Val
      Me.LabelField5Val = LabelField5Val
      Me.LabelField6Val = LabelField6Val
      Me.PrinterIPAddress = PrinterIPAddr
      ' PrintLabel and ReprintLabel are stored independently; nothing here stops both being True
      ' or both being False.
      Me.PrintLabel = Printlabel
      Me.ReprintLabel = ReprintLabel
      ' There is no range check, so a zero or negative quantity is kept as given.
      Me.QtyToPrint = QtyToPrint
      Me.OrigPrintDate = OrigPrintDte
      Me.TimeStamp = TimeStamp
   End Sub

   ''' <summary>
   ''' Not required, so absent members deserialize as 0, False, Nothing or Date.MinValue.
   ''' </summary>
   <DataMember(IsRequired:=False, Order:=0)> _
   Public RecordId As Int64

   ''' <summary>
   ''' Orders 0 to 14 run without gaps in declaration order; a new member should take 15 or above so
   ''' the existing members keep their positions in the serialized sequence.
   ''' </summary>
   <DataMember(IsRequired:=False, Order:=1)> _
   Public AssetId As String

   <DataMember(IsRequired:=False, Order:=2)> _
   Public AssetType As Short

   <DataMember(IsRequired:=False, Order:=3)> _
   Public LabelField1Val As String

   <DataMember(IsRequired:=False, Order:=4)> _
   Public LabelField2Val As String

   <DataMember(IsRequired:=False, Order:=5)> _
   Public LabelField3Val As String

   <DataMember(IsRequired:=False, Order:=6)> _
   Public LabelField4Val As String

   <DataMember(IsRequired:=False, Order:=7)> _
   Public LabelField5Val As String

   <DataMember(IsRequired:=False, Order:=8)> _
   Public LabelField6Val As String

   <DataMember(IsRequired:=False, Order:=9)> _
   Public PrinterIPAddress As String

   <DataMember(IsRequired:=False, Order:=10)> _
   Public PrintLabel As Boolean

   <DataMember(IsRequired:=False, Order:=11)> _
   Public ReprintLabel As Boolean

   <DataMember(IsRequired:=False, Order:=12)> _
   Public QtyToPrint As Integer

   ''' <summary>
   ''' OrigPrintDate and TimeStamp are separate from the base CurrentTime; no constructor here fills
   ''' either of them automatically.
   ''' </summary>
   <DataMember(IsRequired:=False, Order:=13)> _
   Public OrigPrintDate As DateTime

   <DataMember(IsRequired:=False, Order:=14)> _
   Public TimeStamp As DateTime

   ''' <summary>
   ''' Copies only this class's fields. The clone gets a fresh CurrentTime and a cleared error
   ''' instead of the source's.
   ''' </summary>
   Public Function Clone() As LabelPrint
      ' The strings are copied as references, which is enough because .NET strings are immutable;
      ' every other field is a value type, so the clone and the source share nothing changeable.
      Return New LabelPrint() With {
         .RecordId = Me.RecordId,
         .AssetId = Me.AssetId,
         .AssetType = Me.AssetType,
         .LabelField1Val = Me.LabelField1Val,
         .LabelField2Val = Me.LabelField2Val,
         .LabelField3Val = Me.LabelField3Val,
         .LabelField4Val = Me.LabelField4Val,
         .LabelField5Val = Me.LabelField5Val,
         .LabelField6Val = Me.LabelField6Val,
         .PrinterIPAddress = Me.PrinterIPAddress,
         .PrintLabel = Me.PrintLabel,
         .ReprintLabel = Me.ReprintLabel,
         .QtyToPrint = Me.QtyToPrint,
         .OrigPrintDate = Me.OrigPrintDate,
         .TimeStamp = Me.TimeStamp
      }
   End Function

End Class
