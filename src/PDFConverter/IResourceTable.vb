' Declares six read-only images for two items, account and message, each with a normal, a
' mouse-enter and a mouse-down variant, which an implementer must supply.
Namespace PDFConverter
Interface IResourceTable
    ReadOnly Property ImageAccount() As Image
    ReadOnly Property ImageMessage() As Image
    ReadOnly Property ImageAccountMouseEnter() As Image
    ReadOnly Property ImageMessageMouseEnter() As Image
    ReadOnly Property ImageAccountMouseDown() As Image
    ReadOnly Property ImageMessageMouseDown() As Image
End Interface
End Namespace
