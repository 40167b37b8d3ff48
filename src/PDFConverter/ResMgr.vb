Namespace PDFConverter
''' <summary>
''' The button images of IResourceTable, taken from My.Resources.
''' </summary>
Friend Class ResMgr
    ''' <summary>
    ''' One shared instance serves every caller. Each property hands back the same My.Resources
    ''' bitmap object on every call, so a caller that disposes an image takes it from every other
    ''' user.
    ''' </summary>
    Public Shared ReadOnly Property Table As IResourceTable = New ResourceTable()

    ''' <summary>
    ''' Private, so the rest of the program sees these images only through IResourceTable.
    ''' </summary>
    Private Class ResourceTable
        Implements IResourceTable

        ''' <summary>
        ''' Each button has three images: normal, mouse over (MouseEnter) and pressed (MouseDown).
        ''' Here each one is an 18x18 bitmap.
        ''' </summary>
        Public ReadOnly Property ImageAccount As Image Implements IResourceTable.ImageAccount
            Get
                Return My.Resources.account_normal
            End Get
        End Property
        Public ReadOnly Property ImageMessage As Image Implements IResourceTable.ImageMessage
            Get
                Return My.Resources.message
            End Get
        End Property
        Public ReadOnly Property ImageAccountMouseEnter As Image Implements IResourceTable.ImageAccountMouseEnter
            Get
                Return My.Resources.account_hover
            End Get
        End Property
        Public ReadOnly Property ImageMessageMouseEnter As Image Implements IResourceTable.ImageMessageMouseEnter
            Get
                Return My.Resources.message_hover
            End Get
        End Property
        Public ReadOnly Property ImageAccountMouseDown As Image Implements IResourceTable.ImageAccountMouseDown
            Get
                Return My.Resources.account_down
            End Get
        End Property
        Public ReadOnly Property ImageMessageMouseDown As Image Implements IResourceTable.ImageMessageMouseDown
            Get
                Return My.Resources.message_down
            End Get
        End Property
    End Class
End Class
End Namespace
