Option Compare Text
Option Explicit On

Partial Friend Class AboutBox1
    Inherits System.Windows.Forms.Form

    Private m_scheme As New CColorScheme

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' translate language items
        With My.Application.Info
            Me.Text = sT_("About %1", .ProductName)
            lblProductName.Text = .ProductName
            lblVersion.Text = sT_("Version %1", .Version.ToString)
            lblCopyright.Text = .Copyright
            lblDescription.Text = .Description
        End With
        btnOK.Text = sT_("OK")
    End Sub

    ''' <summary>
    ''' Colours the box from the scheme, as the main form colours its scale boxes.
    ''' </summary>
    Public Property colorScheme() As CColorScheme.eColorSchemes
        Get
            Return m_scheme.Scheme
        End Get
        Set(ByVal value As CColorScheme.eColorSchemes)
            m_scheme.Scheme = value
            BackColor = m_scheme.colorBgGradEnd
            lblProductName.ForeColor = m_scheme.colorData
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Close()
    End Sub

End Class
