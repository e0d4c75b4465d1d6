Public Class formHelp
    ''' <summary>
    ''' The culture name is read once, when the form is created, so a later culture change does not
    ''' change which help text appears.
    ''' </summary>
    Dim local As String = Globalization.CultureInfo.CurrentCulture.ToString
    Dim helpText As String

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Hiding rather than closing keeps this instance, so the same form can be shown again.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Visible = False
    End Sub

    Private Sub formHelp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only the Danish culture sets the help text; for any other culture, helpBox keeps the
        ' text it had before Load.
        If local = "da-DK" Then
            helpText = "DCOM Config er udviklet for at hjælpe med at konfigurere DCOM til TAC Vista produkter - DCOM skal konfigureres når du installerer TAC Vista, og hvis du skifter TAC Vista Server run mode." & vbCrLf & vbCrLf & _
            "Klik på den knap der viser hvad du har installeret, og check status nederst i vinduet." & vbCrLf & vbCrLf & _
            "Så enkelt er det!" & vbCrLf & vbCrLf & "Hvis du har forslag kan du skrive en mail til:" & vbCrLf & "feedback@configtool.example"
            helpBox.Text = helpText
        End If

    End Sub

End Class
