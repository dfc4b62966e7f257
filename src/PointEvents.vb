Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Creates and edits HEM events at a map point or for a set of candidates. x and y are map
''' coordinates; the target is the BrowseName of the event class chosen in the Edit Target combo.
''' Type codes: 0 point event, 1 line start, 2 line end, 3 multiple events upstream, 4 multiple
''' events downstream.
''' </summary>
Public Class PointEvents

    ''' <summary>Creates an event of the given type at the point; dInMeas -1 means no given measure.</summary>
    Public Sub CreateEvent(ByVal dX As Double, ByVal dY As Double, ByVal sTarget As String, ByVal pApp As IApplication, ByVal iType As Integer, ByVal dInMeas As Double)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.CreateEvent")
    End Sub

    ''' <summary>Moves the selected event (m_CandidateEvtSelect) or one end of it to the point.</summary>
    Public Sub ModifyEvent(ByVal dX As Double, ByVal dY As Double, ByVal pApp As IApplication, ByVal iType As Integer)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.ModifyEvent")
    End Sub

    ''' <summary>Creates a line event over the whole reach at the point.</summary>
    Public Sub CreateWholeReachLineEvent(ByVal dX As Double, ByVal dY As Double, ByVal sTarget As String, ByVal pApp As IApplication)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.CreateWholeReachLineEvent")
    End Sub

    ''' <summary>Type 1 sets the start point, type 2 measures the linear distance to the point.</summary>
    Public Sub MeasureEvent(ByVal dX As Double, ByVal dY As Double, ByVal sTarget As String, ByVal pApp As IApplication, ByVal iType As Integer)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.MeasureEvent")
    End Sub

    ''' <summary>Type 1 sets the start point, type 2 goes dDistance along the network from it.</summary>
    Public Sub GoXDistance(ByVal dX As Double, ByVal dY As Double, ByVal pApp As IApplication, ByVal iType As Integer, ByVal dDistance As Double)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.GoXDistance")
    End Sub

    ''' <summary>Splits the selected event at the point.</summary>
    Public Sub SplitEvent(ByVal dX As Double, ByVal dY As Double, ByVal pApp As IApplication, ByVal iType As Integer)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.SplitEvent")
    End Sub

    ''' <summary>Copies the candidates' events to the target class.</summary>
    Public Sub CopyEventMultiple(ByVal sTarget As String, ByVal cCandidates As Collection, ByVal pApp As IApplication)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.CopyEventMultiple")
    End Sub

    ''' <summary>Deletes the candidates' events.</summary>
    Public Sub DeleteEventMultiple(ByVal pApp As IApplication, ByVal cCandidates As Collection)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.DeleteEventMultiple")
    End Sub

    ''' <summary>Creates an entire-waterbody area event for each candidate.</summary>
    Public Sub CreateEntireAreaEventMultiple(ByVal sTarget As String, ByVal cCandidates As Collection, ByVal pApp As IApplication)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.CreateEntireAreaEventMultiple")
    End Sub

    ''' <summary>Creates an entire-waterbody area event for m_Candidate.</summary>
    Public Sub CreateEntireAreaEvent(ByVal pApp As IApplication, ByVal sTarget As String)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.CreateEntireAreaEvent")
    End Sub

    ''' <summary>Merges the two candidates' events.</summary>
    Public Sub MergeEvents(ByVal sTarget As String, ByVal cCandidates As Collection, ByVal pApp As IApplication)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.MergeEvents")
    End Sub

    ''' <summary>Deletes the event feature; Nothing means the event under update.</summary>
    Public Sub DeleteEvent(ByVal pApp As IApplication, ByVal pFeat As IFeature)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.DeleteEvent")
    End Sub

    ''' <summary>Creates point events from the selected NHD points.</summary>
    Public Sub ImportSelectedNHDPoints(ByVal sWhich As String)
        Throw New NotImplementedException("Job 5 sketch events: PointEvents.ImportSelectedNHDPoints")
    End Sub

    ''' <summary>Previews the re-located end (type 1 from, 2 to) of a sync event.</summary>
    Public Sub PreviewEvent(ByVal dX As Double, ByVal dY As Double, ByVal pApp As IApplication, ByVal iType As Integer, ByVal pEvent As SyncEvent)
        Throw New NotImplementedException("Job 9 interactive sync: PointEvents.PreviewEvent")
    End Sub

End Class
