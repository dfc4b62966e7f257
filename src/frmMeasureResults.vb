' Dialog that shows one length, given in feet or meters, converted into feet, meters, miles and
' kilometers. The constructor stores the length and its unit and selects the U.S. survey foot
' definition, and the Load handler then fills the result boxes. Two menu items switch between
' survey and international foot factors and recompute from the same stored length. Each result is
' rounded to five decimal places.
Option Strict Off
Option Explicit On
Public Class frmMeasureResults
	Inherits System.Windows.Forms.Form
    Private m_dblLength As Double
	Private m_strUOM As String
    Private m_CurrentConvConst As String
    ''' <summary>
    ''' Runs the designer constructor first so the controls exist; the fields must be set here
    ''' because Load reads them when the form is shown.
    ''' </summary>
    Public Sub New(ByVal strUOM As String, ByVal dblLength As Double)
        Me.New()

        Me.m_dblLength = dblLength
        Me.m_strUOM = strUOM
        Me.ConversionConstant = "SURVEYFOOT"

    End Sub
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
#End Region 
    ''' <summary>
    ''' Expected to hold "SURVEYFOOT" or "INTERNATIONAL"; any other value, including Nothing after
    ''' the parameterless constructor, matches no inner case and leaves every result at 0.
    ''' </summary>
    Private Property ConversionConstant() As String
        Get
            Return m_CurrentConvConst
        End Get
        Set(ByVal value As String)
            m_CurrentConvConst = value
        End Set
    End Property

    Private Sub mnuItemSurveyFoot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemSurveyFoot.Click
        ConversionConstant = "SURVEYFOOT"

        txtConv.Text = "U.S. Survey Foot"
        CalculateMeasureValues()
    End Sub

    Private Sub mnuItemInternational_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemInternational.Click
        ConversionConstant = "INTERNATIONAL"

        txtConv.Text = "International"
        CalculateMeasureValues()
    End Sub

    ''' <summary>
    ''' Recomputes all four boxes from the stored length. Example: 1000 FOOT in survey mode gives
    ''' 304.800609601 m, shown as 304.80061, and 0.30480061 km, shown as 0.3048; in international
    ''' mode it gives 304.8 m.
    ''' </summary>
    Private Sub CalculateMeasureValues()
        Dim dblFoot As Double, dblMeters As Double
        Dim dblKiloMeters As Double, dblMiles As Double
        Dim dblLength As Double
        dblLength = m_dblLength
        'clear out the result labels
        txtFeetVal.Text = ""
        txtKMVal.Text = ""
        txtMetersVal.Text = ""
        txtMilesVal.Text = ""
        ' A unit other than FOOT, FOOT_US or METER matches nothing, so all four boxes show 0.
        Select Case m_strUOM
            'based on UOM convert to all the other units
            'have to account for survey/international feet
            Case "FOOT", "FOOT_US"
                Select Case ConversionConstant
                    Case "SURVEYFOOT"
                        dblFoot = dblLength
                        dblMeters = dblLength * 0.304800609601
                        dblMiles = dblLength * 0.00018939394
                        ' Kilometers are taken from the computed meters, so they follow the chosen
                        ' foot definition.
                        dblKiloMeters = dblMeters * 0.001
                    Case "INTERNATIONAL"
                        dblFoot = dblLength
                        dblMeters = dblLength * 0.3048
                        dblMiles = dblLength * 0.00018939394
                        dblKiloMeters = dblMeters * 0.001
                End Select
            Case "METER"
                Select Case ConversionConstant
                    Case "SURVEYFOOT"
                        dblFoot = dblLength * 3.280833
                        dblMeters = dblLength
                        dblMiles = dblLength * 0.0006213699
                        dblKiloMeters = dblMeters * 0.001
                    Case "INTERNATIONAL"
                        dblFoot = dblLength * 3.280839895
                        dblMeters = dblLength
                        dblMiles = dblLength * 0.0006213711922
                        dblKiloMeters = dblMeters * 0.001
                End Select
        End Select

        'Set the results
        txtFeetVal.Text = (Math.Round(dblFoot, 5)).ToString
        txtMetersVal.Text = (Math.Round(dblMeters, 5)).ToString
        txtMilesVal.Text = (Math.Round(dblMiles, 5)).ToString
        txtKMVal.Text = (Math.Round(dblKiloMeters, 5)).ToString
    End Sub
    ''' <summary>
    ''' Clears the stored length and unit, so any later recalculation on this instance shows zeros.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'reset module level variables
        m_dblLength = 0
        m_strUOM = Nothing

		Me.Close()
	End Sub
	
    ''' <summary>
    ''' The label text matches the survey-foot mode that the constructor sets by default.
    ''' </summary>
    Private Sub frmMeasureResults_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CalculateMeasureValues()
        txtConv.Text = "U.S. Survey Foot"
    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub

    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click

    End Sub

    Private Sub Label6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label6.Click

    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click

    End Sub


End Class
