''' <summary>
''' Lets any holder raise HEMDone through AnnounceHEMEvent to notify subscribers.
''' </summary>
Public Class clsHEMEvents

    Public Event HEMDone()

    Public Sub AnnounceHEMEvent()
        RaiseEvent HEMDone()
    End Sub

End Class
