' Stand-in for the ArcGIS host's ESRI.ArcGIS.Framework library (not the host's code).
Namespace ESRI.ArcGIS.Framework

    Public Interface IApplication
    End Interface

    Public Interface ICommandBar
    End Interface

    Public Interface ICommandBars
    End Interface

    Public Interface ICommandItem
    End Interface

    Public Interface INumberDialog
    End Interface

    Public Interface IProgressDialog2
    End Interface

    Public Interface IProgressDialogFactory
    End Interface

    Public Interface IStepProgressor
    End Interface

    Public Class CommandBar
    End Class

    Public Class CommandBars
    End Class

    Public Class NumberDialog
    End Class

    Public Class NumberDialogClass
        Inherits NumberDialog
    End Class

    Public Class ProgressDialogFactory
    End Class

End Namespace
