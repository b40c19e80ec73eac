' Stand-in for InnovaStudio's WYSIWYG HTML editor control, which cannot be had here: a multi-line
' text box whose Text is the HTML that the user typed, and which comes back on postback.
Namespace InnovaStudio
    Public Class WYSIWYGEditor
        Inherits System.Web.UI.WebControls.TextBox

        Public Sub New()
            TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
        End Sub
    End Class
End Namespace
