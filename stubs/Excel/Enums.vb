' Stand-in for the Microsoft.Office.Interop.Excel assembly, written for this project (it is not
' Microsoft's interop assembly and needs no COM or Excel): plain classes that do the work through
' ClosedXML. This file: the enumerations the code names, with Excel's own numeric values.
' Constants (and Range, in Range.vb) live in this namespace so that a file-level
' "Imports Microsoft.Office.Interop.Excel" wins over Microsoft.VisualBasic.Constants.

Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlLeft = -4131
        xlCenter = -4108
    End Enum

    Public Enum XlHAlign
        xlHAlignLeft = -4131
        xlHAlignCenter = -4108
    End Enum

    Public Enum XlVAlign
        xlVAlignCenter = -4108
        xlVAlignBottom = -4107
    End Enum

    Public Enum XlDirection
        xlUp = -4162
        xlDown = -4121
        xlToLeft = -4159
    End Enum

    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDash = -4115
        xlDashDot = 4
        xlDashDotDot = 5
        xlDot = -4118
        xlDouble = -4119
        xlSlantDashDot = 13
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
        xlMedium = -4138
        xlThick = 4
    End Enum

    Public Enum XlFileFormat
        xlOpenXMLWorkbook = 51
    End Enum

    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
    End Enum

    Public Enum XlSaveConflictResolution
        xlLocalSessionChanges = 2
    End Enum

    Public Enum XlPasteType
        xlPasteAll = -4104
        xlPasteFormats = -4122
        xlPasteValues = -4163
    End Enum

    Public Enum XlPasteSpecialOperation
        xlPasteSpecialOperationNone = -4142
    End Enum

    Public Enum XlCutCopyMode
        xlCopy = 1
    End Enum

End Namespace
