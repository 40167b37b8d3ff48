' Part of the replacement for the maker's common library, Zenvitor.CommUtilities, which no registry serves.
' The program's fonts and DPI scaling, done for real with System.Drawing.

Namespace Zenvitor.CommUtilities
''' <summary>
''' The program's fonts, named by their size in pixels at 96 DPI (Font12 is 9 points); they are made
''' in points, so they grow with the screen's DPI.
''' </summary>
Public Class Fonts
    Public Shared ReadOnly Property Font12 As Font = Make(12, FontStyle.Regular)
    Public Shared ReadOnly Property Font14 As Font = Make(14, FontStyle.Regular)
    Public Shared ReadOnly Property Font16 As Font = Make(16, FontStyle.Regular)
    Public Shared ReadOnly Property Font16Bold As Font = Make(16, FontStyle.Bold)
    Public Shared ReadOnly Property Font22Bold As Font = Make(22, FontStyle.Bold)

    Private Shared Function Make(pixels As Single, style As FontStyle) As Font
        Return New Font(FontFamily.GenericSansSerif, pixels * 0.75F, style, GraphicsUnit.Point)
    End Function
End Class

''' <summary>
''' Scaling by the screen's DPI (96 DPI is 1.0). The DPI is read once from the display; without a
''' display it is taken as 96.
''' </summary>
Public Class DpiHelper
    Public Enum ScaleXY
        X
        Y
    End Enum

    Private Shared m_dpi As SizeF = SizeF.Empty

    Private Shared ReadOnly Property Dpi As SizeF
        Get
            If m_dpi.IsEmpty Then
                Try
                    Using g = Graphics.FromHwnd(IntPtr.Zero)
                        m_dpi = New SizeF(g.DpiX, g.DpiY)
                    End Using
                Catch ex As Exception
                    m_dpi = New SizeF(96, 96)
                End Try
            End If
            Return m_dpi
        End Get
    End Property

    ''' <summary>Windows asks a program to declare itself DPI aware; there is no such call here, so this does nothing.</summary>
    Public Shared Sub SetDpiAware()
    End Sub

    Public Shared ReadOnly Property DpiScaleFactorX As Single
        Get
            Return Dpi.Width / 96.0F
        End Get
    End Property

    Private Shared ReadOnly Property DpiScaleFactorY As Single
        Get
            Return Dpi.Height / 96.0F
        End Get
    End Property

    ''' <summary>True when the screen is not at 96 DPI.</summary>
    Public Shared ReadOnly Property Scaled As Boolean
        Get
            Return DpiScaleFactorX <> 1.0F OrElse DpiScaleFactorY <> 1.0F
        End Get
    End Property

    Public Shared Function GetScaledSize(size As Size) As Size
        Return New Size(CInt(size.Width * DpiScaleFactorX), CInt(size.Height * DpiScaleFactorY))
    End Function

    Public Shared Function GetScaledValue(value As Integer, xy As ScaleXY) As Integer
        Return CInt(value * If(xy = ScaleXY.X, DpiScaleFactorX, DpiScaleFactorY))
    End Function
End Class
End Namespace
