Imports System.IO
Imports System.Runtime.Serialization

''' <summary>
''' On-disk store of observations waiting to be sent to the Core. Each observation is one file
''' (TagObs_&lt;id&gt;.xml) in the store folder; ids rise with each Append, so GetOldest returns the
''' observations in the order they were kept, also after a restart.
''' </summary>
Public Class TagObservationStore
    Private Const FILE_PREFIX As String = "TagObs_"
    Private Const FILE_EXT As String = ".xml"

    Private ReadOnly mFolder As String
    Private ReadOnly mIds As New SortedSet(Of Integer)
    Private ReadOnly mSerializer As New DataContractSerializer(GetType(Observation))
    Private mNextId As Integer = 1

    Public Sub New(Folder As String)
        mFolder = Folder
    End Sub

    ''' <summary>
    ''' Creates the folder if missing and picks up the observations already in it.
    ''' </summary>
    Public Sub Open()
        SyncLock mIds
            Directory.CreateDirectory(mFolder)
            mIds.Clear()
            For Each FileName As String In Directory.GetFiles(mFolder, FILE_PREFIX & "*" & FILE_EXT)
                Dim Id As Integer
                If Integer.TryParse(Path.GetFileNameWithoutExtension(FileName).Substring(FILE_PREFIX.Length), Id) Then
                    mIds.Add(Id)
                End If
            Next
            mNextId = If(mIds.Count = 0, 1, mIds.Max + 1)
        End SyncLock
    End Sub

    Public ReadOnly Property IsEmpty As Boolean
        Get
            SyncLock mIds
                Return mIds.Count = 0
            End SyncLock
        End Get
    End Property

    Public Sub Append(Obs As Observation)
        SyncLock mIds
            Dim Id As Integer = mNextId
            Using fs As New FileStream(GetFileName(Id), FileMode.Create)
                mSerializer.WriteObject(fs, Obs)
            End Using
            mIds.Add(Id)
            mNextId = Id + 1
        End SyncLock
    End Sub

    ''' <summary>
    ''' Reads the oldest observation kept; False when the store is empty.
    ''' </summary>
    Public Function GetOldest(ByRef Id As Integer, ByRef Obs As Observation) As Boolean
        SyncLock mIds
            If mIds.Count = 0 Then Return False
            Id = mIds.Min
            Using fs As New FileStream(GetFileName(Id), FileMode.Open, FileAccess.Read)
                Obs = CType(mSerializer.ReadObject(fs), Observation)
            End Using
            Obs.RecordId = Id
            Return True
        End SyncLock
    End Function

    Public Sub DeleteTagObservation(Id As Integer)
        SyncLock mIds
            File.Delete(GetFileName(Id))
            mIds.Remove(Id)
        End SyncLock
    End Sub

    Private Function GetFileName(Id As Integer) As String
        Return Path.Combine(mFolder, FILE_PREFIX & Id.ToString("D10") & FILE_EXT)
    End Function
End Class
