Public Class PointEvents
End Class
