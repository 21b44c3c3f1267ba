''' <summary>
''' One button of a MaxTabbedPanelBase. The panel builds a RadioButton for it (Radio) when it lays
''' out the bar; setting a property afterwards asks the owner to refresh that button.
''' </summary>
Public Class MaxTabbedItem

    ''' <summary>
    ''' The button the owner built for this item, Nothing until the bar is laid out.
    ''' </summary>
    Public Radio As RadioButton

    Public Sub New(p_key As String, p_text As String, p_stringa_immagine As String, p_enabled As Boolean, p_visibile As Boolean)
        _key = p_key
        _text = p_text
        _immagine = TabbedPanel.Button.StringToImage(p_stringa_immagine)
        _enabled = p_enabled
        _visibile = p_visibile
    End Sub

    Private _key As String = ""
    Public ReadOnly Property Key As String
        Get
            Return _key
        End Get
    End Property

    Private _text As String = ""
    Public Property Text As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = value
            _notify()
        End Set
    End Property

    Private _immagine As Image = Nothing
    Public ReadOnly Property Immagine As Image
        Get
            Return _immagine
        End Get
    End Property

    ''' <summary>
    ''' The image as PNG Base64 text; "" or text that is not an image gives no image.
    ''' </summary>
    Public Property StringaImmagine As String
        Get
            Return TabbedPanel.Button.ImageToString(_immagine)
        End Get
        Set(value As String)
            _immagine = TabbedPanel.Button.StringToImage(value)
            _notify()
        End Set
    End Property

    Private _back_ground_immagine As Image = Nothing
    Public Property BackGroundImmagine As Image
        Get
            Return _back_ground_immagine
        End Get
        Set(value As Image)
            _back_ground_immagine = value
            _notify()
        End Set
    End Property

    Private _enabled As Boolean = True
    Public Property Enabled As Boolean
        Get
            Return _enabled
        End Get
        Set(value As Boolean)
            _enabled = value
            _notify()
        End Set
    End Property

    Private _visibile As Boolean = True
    Public Property Visibile As Boolean
        Get
            Return _visibile
        End Get
        Set(value As Boolean)
            _visibile = value
            _notify()
        End Set
    End Property

    ''' <summary>
    ''' Set by the owner's collection when the item is added.
    ''' </summary>
    Public Property Owner As MaxTabbedPanelBase

    Private Sub _notify()
        If Owner IsNot Nothing Then Owner.OnItemChanged(Me)
    End Sub

End Class
