''' <summary>
''' About box whose constructor writes バージョン and the plug-in assembly's version into lblVersion.
''' </summary>
Public Class frmAboutDmLoader

    Public Sub New()
        InitializeComponent()
        lblVersion.Text = "バージョン " & GetType(frmAboutDmLoader).Assembly.GetName().Version.ToString()
    End Sub
End Class
