Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' The edit-task combo that the toolbar embeds through clsCmdEditTask (IToolControl.hWnd).
''' </summary>
Public Class ucEditTask

    Private m_pCompletionNotify As ICompletionNotify

    ''' <summary>
    ''' Handed over by the toolbar in IToolControl.OnFocus, to tell it when the user is done.
    ''' </summary>
    Public Property CompletionNotify() As ICompletionNotify
        Get
            Return m_pCompletionNotify
        End Get
        Set(ByVal value As ICompletionNotify)
            m_pCompletionNotify = value
        End Set
    End Property

End Class
