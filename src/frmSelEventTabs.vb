' Shows a checklist of the names passed to the constructor, lets the user tick any subset and
' stores the ticked names in m_EvtFCCollection, or Nothing on cancel. Load fills the list and
' shows the prompt. The check handler, Select All and Clear All keep the Done button enabled only
' while at least one item is ticked. Done copies the ticked items into a new Collection before
' closing.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports System.ComponentModel

Public Class frmSelEventTabs

    Private m_collEventFCNames As Collection

    ''' <summary>
    ''' Use this constructor. It first runs the parameterless one, so InitializeComponent finishes
    ''' before the names and prompt are stored for Load to read.
    ''' </summary>
    Public Sub New(ByVal collEventFCNames As Collection, ByVal strPrompt As String)
        MyClass.New()
        m_collEventFCNames = collEventFCNames
        m_strPrompt = strPrompt
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private m_strPrompt As String

    Private Sub frmSelEventTabs_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

    End Sub

    ''' <summary>
    ''' m_collEventFCNames must already be set by the two-argument constructor, because For Each
    ''' fails on Nothing. Each element is converted to String as it is added.
    ''' </summary>
    Private Sub frmSelEventTabs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strItem As String
        clstEvtFC.Items.Clear()

        For Each strItem In m_collEventFCNames
            clstEvtFC.Items.Add(strItem)

        Next

        lblPrompt.Text = m_strPrompt
        ' Done starts disabled because nothing is ticked on load.
        cmdDone.Enabled = False

    End Sub


    Private Sub cmdClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearAll.Click
        Dim intItem As Integer

        Try
            For Each intItem In clstEvtFC.CheckedIndices
                clstEvtFC.SetItemCheckState(intItem, CheckState.Unchecked)

            Next

            ' Done is disabled directly because no items remain ticked after the loop.
            cmdDone.Enabled = False
        Catch ex As Exception
            logError(ex)

        End Try
    End Sub

    Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAll.Click
        Dim intItem As Integer

        Try
            For intItem = 0 To clstEvtFC.Items.Count - 1
                clstEvtFC.SetItemChecked(intItem, True)

            Next

            cmdDone.Enabled = True
        Catch ex As Exception
            logError(ex)

        End Try
    End Sub

    ''' <summary>
    ''' A fresh Collection is built, so later changes to the list do not affect the result that is
    ''' handed back.
    ''' </summary>
    Private Sub cmdDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim collEvtFCNames As Collection
        Dim strItem As String

        Try
            collEvtFCNames = New Collection
            For Each strItem In clstEvtFC.CheckedItems
                collEvtFCNames.Add(strItem)

            Next

            m_EvtFCCollection = collEvtFCNames

            Me.Close()
        Catch ex As Exception
            logError(ex)

        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Nothing tells the caller that the user cancelled, which is different from an empty
        ' selection.
        m_EvtFCCollection = Nothing
        Me.Close()
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the new state is applied, so CheckedItems still includes the item
    ''' being unticked. For example, with two items ticked, unticking one sees a count of 2, which
    ''' is more than 1, so Done stays enabled. With one item ticked, the count is 1, so Done is
    ''' disabled.
    ''' </summary>
    Private Sub clstLayers_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles clstEvtFC.ItemCheck
        If e.NewValue = CheckState.Unchecked Then
            If clstEvtFC.CheckedItems.Count > 1 Then
                cmdDone.Enabled = True
            Else
                cmdDone.Enabled = False
            End If
        Else
            cmdDone.Enabled = True
        End If
    End Sub


End Class
