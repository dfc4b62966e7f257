' Stand-in for the ArcGIS host's ESRI.ArcGIS.Framework library (not the host's code).
Namespace ESRI.ArcGIS.Framework

    ''' <summary>The host application (ArcMap or ArcCatalog) a command is created in.</summary>
    Public Interface IApplication
        ReadOnly Property Document() As IDocument
        ReadOnly Property StatusBar() As IStatusBar
        Property CurrentTool() As ICommandItem
        ReadOnly Property hWnd() As Integer
        Function FindExtensionByCLSID(ByVal extensionCLSID As ESRI.ArcGIS.esriSystem.IUID) As ESRI.ArcGIS.esriSystem.IExtension
        Function FindExtensionByName(ByVal extensionName As String) As ESRI.ArcGIS.esriSystem.IExtension
    End Interface

    ''' <summary>The application's document; holds the command bars.</summary>
    Public Interface IDocument
        ReadOnly Property CommandBars() As ICommandBars
    End Interface

    Public Interface IStatusBar
        Property Message(ByVal pane As Integer) As String
    End Interface

    Public Interface ICommandItem
        ReadOnly Property Command() As ESRI.ArcGIS.SystemUI.ICommand
        Sub Execute()
    End Interface

    Public Interface ICommandBar
        Function Add(ByVal identifier As Object, Optional ByVal index As Object = Nothing) As ICommandItem
        Function Popup(Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0) As ICommandItem
    End Interface

    Public Interface ICommandBars
        Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem
        Function Create(ByVal name As String, ByVal barType As ESRI.ArcGIS.SystemUI.esriCmdBarType) As ICommandBar
    End Interface

    Public Interface INumberDialog
        ReadOnly Property Value() As Double
        Function DoModal(ByVal title As String, ByVal defaultValue As Double, ByVal numDecimals As Integer, ByVal hWnd As Integer) As Boolean
    End Interface

    Public Interface IProgressDialog2
        Property Title() As String
        Property Description() As String
        Property CancelEnabled() As Boolean
        Sub HideDialog()
    End Interface

    Public Interface IProgressDialogFactory
        Function Create(ByVal trackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal hWnd As Integer) As ESRI.ArcGIS.esriSystem.IProgressor
    End Interface

    Public Interface IStepProgressor
        Inherits ESRI.ArcGIS.esriSystem.IProgressor
        Property MinRange() As Integer
        Property MaxRange() As Integer
        Property StepValue() As Integer
    End Interface

    ''' <summary>A command bar (toolbar, menu or shortcut menu) of the host.</summary>
    Public Class CommandBar
        Implements ICommandBar, ICommandItem

        Public Function Add(ByVal identifier As Object, Optional ByVal index As Object = Nothing) As ICommandItem Implements ICommandBar.Add
            Throw New NotImplementedException("CommandBar.Add")
        End Function
        Public Function Popup(Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0) As ICommandItem Implements ICommandBar.Popup
            Throw New NotImplementedException("CommandBar.Popup")
        End Function
        Public ReadOnly Property Command() As ESRI.ArcGIS.SystemUI.ICommand Implements ICommandItem.Command
            Get
                Throw New NotImplementedException("CommandBar.Command")
            End Get
        End Property
        Public Sub Execute() Implements ICommandItem.Execute
            Throw New NotImplementedException("CommandBar.Execute")
        End Sub
    End Class

    ''' <summary>The collection of the host's command bars.</summary>
    Public Class CommandBars
        Implements ICommandBars

        Public Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem Implements ICommandBars.Find
            Throw New NotImplementedException("CommandBars.Find")
        End Function
        Public Function Create(ByVal name As String, ByVal barType As ESRI.ArcGIS.SystemUI.esriCmdBarType) As ICommandBar Implements ICommandBars.Create
            Throw New NotImplementedException("CommandBars.Create")
        End Function
    End Class

    ''' <summary>The host's dialog asking for one number.</summary>
    Public Class NumberDialog
        Implements INumberDialog

        Public ReadOnly Property Value() As Double Implements INumberDialog.Value
            Get
                Throw New NotImplementedException("NumberDialog.Value")
            End Get
        End Property
        Public Function DoModal(ByVal title As String, ByVal defaultValue As Double, ByVal numDecimals As Integer, ByVal hWnd As Integer) As Boolean Implements INumberDialog.DoModal
            Throw New NotImplementedException("NumberDialog.DoModal")
        End Function
    End Class

    Public Class NumberDialogClass
        Inherits NumberDialog
    End Class

    ''' <summary>Creates the host's progress dialogs.</summary>
    Public Class ProgressDialogFactory
        Implements IProgressDialogFactory

        Public Function Create(ByVal trackCancel As ESRI.ArcGIS.esriSystem.ITrackCancel, ByVal hWnd As Integer) As ESRI.ArcGIS.esriSystem.IProgressor Implements IProgressDialogFactory.Create
            Throw New NotImplementedException("ProgressDialogFactory.Create")
        End Function
    End Class

End Namespace
