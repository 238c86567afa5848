''' <summary>
''' A Yes/No prompt for a Report_Stuff. It shows the run's Application as its title and
''' ConfirmationMessage as its text, then records the click in ConfirmationResult.
''' </summary>
Public Class frmConfirm

    ''' <summary>
    ''' Must be assigned through Report_Info before the form loads, because Load and both buttons
    ''' read it.
    ''' </summary>
    Private This_Report As Report_Stuff

    Public Property Report_Info() As Report_Stuff
        Get
            Return This_Report
        End Get
        Set(ByVal value As Report_Stuff)
            This_Report = value
        End Set
    End Property

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        This_Report.ConfirmationResult = True
        ' Only this prompt closes; the host's other forms stay open.
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        This_Report.ConfirmationResult = False
        Me.Close()
    End Sub

    Private Sub frmConfirm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = Report_Info.Application
        Me.Label1.Text = Report_Info.ConfirmationMessage

    End Sub
End Class
