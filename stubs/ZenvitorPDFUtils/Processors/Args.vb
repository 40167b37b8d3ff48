' Part of the replacement for the maker's PDF library, ZenvitorPDFUtils, which no registry serves.
' A task's arguments, read from its JSON, and the action names.

' The task that start-task sends (a Newtonsoft JObject, or the same as a JSON string):
'
'   {
'     "task_id": "task-1",
'     "action": "rotate-pdf",
'     "input": [
'       {"file": "/home/me/report.pdf", "password": ""},
'       {"file": "/home/me/locked.pdf", "password": "secret"}
'     ],
'     "args": {"page_range": "1-3", "angle": 90}
'   }
'
' The output folder is not part of it: TaskManager sets Args.OutputDir from its config.
'
' Actions and their args (every args key may be left out; page_range applies to every action that
' reads PDF pages, e.g. "1-5" or "1,3,6-9", empty for all):
'   pdf2word, pdf2ppt, pdf2excel, pdf2html, pdf2text   -
'   pdf2image          image_type: "jpg" (default) or "png"
'   merge-pdf          - (the inputs in their order)
'   image2pdf          - (the images in their order, one page each)
'   split-pdf, compress-pdf, unlock-pdf                -
'   protect-pdf        password (required)
'   rotate-pdf         angle: 90 (default), 180, 270, -90 ...
'   word2pdf, ppt2pdf, excel2pdf                       -
'   add-watermark      text (required)
'   add-page-number    -
'   edit-pdf           texts: [{"page": 1, "text": "Hello", "x": 72, "y": 720, "size": 12}]
'                      (x, y in points from the page's lower left corner; size defaults to 12)
'   ocr                -
'   extract-resources  -
' Any other action name is Unsupported.
Imports Newtonsoft.Json.Linq

Namespace ZenvitorPDFUtils.Processors

''' <summary>
''' A task read from its JSON (shape at the top of this file).
''' </summary>
Public Class Args
    Public Property TaskID As String = String.Empty
    Public Property Action As String = String.Empty
    Public Property Inputs As FileMetaInfo() = {}
    Public Property OutputDir As String = String.Empty
    Private m_args As New JObject

    Public Shared Function Parse(obj As Object) As Args
        Dim task As JObject = If(TypeOf obj Is String, JObject.Parse(CStr(obj)), TryCast(obj, JObject))
        Dim result As New Args
        If task Is Nothing Then Return result
        result.TaskID = CStr(task("task_id"))
        result.Action = CStr(task("action"))
        Dim inputs = TryCast(task("input"), JArray)
        If inputs IsNot Nothing Then
            result.Inputs = inputs.Select(Function(item) New FileMetaInfo With {
                .FileName = CStr(item("file")),
                .Password = If(CStr(item("password")), String.Empty)
            }).ToArray()
        End If
        result.m_args = If(TryCast(task("args"), JObject), New JObject)
        Return result
    End Function

    ''' <summary>
    ''' The action's arg named key as a plain value (a list stays a JSON token); Nothing gives all args as a JObject.
    ''' </summary>
    Public Function GetArgs(key As String) As Object
        If key Is Nothing Then Return m_args
        Return Plain(m_args(key))
    End Function

    Friend Shared Function Plain(token As JToken) As Object
        If TypeOf token Is JValue Then Return DirectCast(token, JValue).Value
        Return token
    End Function
End Class

Public Class Actions
    Public Enum enumActionType
        Unsupported = 0
        PdfToWord
        PdfToPpt
        PdfToExcel
        PdfToHTML
        PdfToText
        PdfToImage
        MergePdf
        ImageToPdf
        SplitPdf
        CompressPdf
        UnlockPdf
        ProtectPdf
        RotatePdf
        WordToPdf
        PPTToPdf
        ExcelToPdf
        AddWatermark
        AddPageNumber
        EditPdf
        Ocr
        ExtractResources
    End Enum

    Private Shared ReadOnly m_names As New Dictionary(Of String, enumActionType)(StringComparer.OrdinalIgnoreCase) From {
        {"pdf2word", enumActionType.PdfToWord},
        {"pdf2ppt", enumActionType.PdfToPpt},
        {"pdf2excel", enumActionType.PdfToExcel},
        {"pdf2html", enumActionType.PdfToHTML},
        {"pdf2text", enumActionType.PdfToText},
        {"pdf2image", enumActionType.PdfToImage},
        {"merge-pdf", enumActionType.MergePdf},
        {"image2pdf", enumActionType.ImageToPdf},
        {"split-pdf", enumActionType.SplitPdf},
        {"compress-pdf", enumActionType.CompressPdf},
        {"unlock-pdf", enumActionType.UnlockPdf},
        {"protect-pdf", enumActionType.ProtectPdf},
        {"rotate-pdf", enumActionType.RotatePdf},
        {"word2pdf", enumActionType.WordToPdf},
        {"ppt2pdf", enumActionType.PPTToPdf},
        {"excel2pdf", enumActionType.ExcelToPdf},
        {"add-watermark", enumActionType.AddWatermark},
        {"add-page-number", enumActionType.AddPageNumber},
        {"edit-pdf", enumActionType.EditPdf},
        {"ocr", enumActionType.Ocr},
        {"extract-resources", enumActionType.ExtractResources}
    }

    Public Shared Function GetActionType(name As String) As enumActionType
        Dim action As enumActionType = enumActionType.Unsupported
        If name IsNot Nothing Then m_names.TryGetValue(name, action)
        Return action
    End Function
End Class

End Namespace
