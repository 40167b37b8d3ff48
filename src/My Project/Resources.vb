Namespace My.Resources
''' <summary>
''' The program's art is missing: each image is a blank placeholder of the size it is shown at.
''' </summary>
Friend Module Resources
    Friend ReadOnly Property icon As Icon = Icon.FromHandle(New Bitmap(32, 32).GetHicon())
    Friend ReadOnly Property about As Bitmap = New Bitmap(128, 128)
    Friend ReadOnly Property message As Bitmap = New Bitmap(18, 18)
    Friend ReadOnly Property message_down As Bitmap = New Bitmap(18, 18)
    Friend ReadOnly Property message_hover As Bitmap = New Bitmap(18, 18)
    Friend ReadOnly Property account_normal As Bitmap = New Bitmap(18, 18)
    Friend ReadOnly Property account_down As Bitmap = New Bitmap(18, 18)
    Friend ReadOnly Property account_hover As Bitmap = New Bitmap(18, 18)
End Module
End Namespace
