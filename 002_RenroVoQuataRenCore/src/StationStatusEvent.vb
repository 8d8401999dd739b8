Imports RenleTro.QuataRen.Core

''' <summary>
''' One station status change as StationManager sees it: the station, its status before the
''' update (copied, since the station's own status object is overwritten right after) and the
''' new status.
''' </summary>
Public Class StationStatusEvent

    Public ReadOnly Property StnMaster As StationMaster
        Get
            Return mStnMaster
        End Get
    End Property

    Public ReadOnly Property OldStatus As StationStatus
        Get
            Return mOldStatus
        End Get
    End Property

    Public ReadOnly Property NewStatus As StationStatus
        Get
            Return mNewStatus
        End Get
    End Property

    Public Sub New(StnMaster As StationMaster, OldStatus As StationStatus, NewStatus As StationStatus)
        mStnMaster = StnMaster
        mOldStatus = New StationStatus
        If OldStatus IsNot Nothing Then mOldStatus.Copy(OldStatus)
        mNewStatus = NewStatus
    End Sub

    Public ReadOnly Property IsEnabledChanged As Boolean
        Get
            Return mOldStatus.IsEnabled <> mNewStatus.IsEnabled
        End Get
    End Property

    Public ReadOnly Property IsRunningChanged As Boolean
        Get
            Return mOldStatus.IsRunning <> mNewStatus.IsRunning
        End Get
    End Property

    Public ReadOnly Property IsOnLineChanged As Boolean
        Get
            Return mOldStatus.IsOnLine <> mNewStatus.IsOnLine
        End Get
    End Property

    Public Function AnyStateChanges() As Boolean
        Return IsEnabledChanged Or IsRunningChanged Or IsOnLineChanged
    End Function

    Private mStnMaster As StationMaster
    Private mOldStatus As StationStatus
    Private mNewStatus As StationStatus

End Class
