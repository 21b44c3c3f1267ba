''' <summary>
''' Holds the event data of a click on a help icon, as CheckBoxPlus builds it for MaxLabelPlusHelp.
''' </summary>
Public Class MaxLabelPlus

    Public Class HelpClickedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Text As String
        Public ReadOnly Property HelpMessage As String
        ''' <summary>
        ''' Where the icon was clicked, relative to the icon.
        ''' </summary>
        Public ReadOnly Property Location As Point

        Public Sub New(ByVal p_text As String, ByVal p_help_message As String, ByVal p_location As Point)
            Text = p_text
            HelpMessage = p_help_message
            Location = p_location
        End Sub
    End Class

End Class
