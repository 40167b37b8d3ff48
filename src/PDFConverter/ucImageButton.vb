' A PictureBox that works as a graphical button by swapping its Image among three assigned
' pictures as the mouse enters, presses, releases and leaves.
Imports Zenvitor.CommUtilities

Namespace PDFConverter
Public Class ucImageButton
    Inherits PictureBox

    Public Sub New()

    End Sub

    Private _ImageNormal As Image
    Public Property ImageNormal() As Image
        Get
            Return _ImageNormal
        End Get
        Set(ByVal value As Image)
            _ImageNormal = value
        End Set
    End Property
    Private _ImageMouseHover As Image
    Public Property ImageMouseHover() As Image
        Get
            Return _ImageMouseHover
        End Get
        Set(ByVal value As Image)
            _ImageMouseHover = value
        End Set
    End Property
    Private _ImageMouseDown As Image
    Public Property ImageMouseDown() As Image
        Get
            Return _ImageMouseDown
        End Get
        Set(ByVal value As Image)
            _ImageMouseDown = value
        End Set
    End Property

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        Me.Image = ImageMouseHover
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        Me.Image = ImageNormal
    End Sub

    ''' <summary>
    ''' A press shows ImageMouseDown; if that property was never set, Image becomes Nothing and the
    ''' box looks empty while the button is held.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Me.Image = ImageMouseDown
    End Sub

    ''' <summary>
    ''' A release returns to ImageNormal, not the hover picture, even while the pointer stays
    ''' inside; the hover picture comes back only after the pointer leaves and re-enters.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        Me.Image = ImageNormal
    End Sub

End Class
End Namespace
