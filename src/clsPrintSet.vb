''' <summary>
''' Holds a print job's page count, size, index range, scale, margins and preview flag as
''' auto-implemented properties with no validation, so nothing keeps the start and end page indices
''' consistent.
''' </summary>
Public Class clsPrintSet

    Public Property IsPreview As Boolean
    Public Property PageCount As Integer
    Public Property PageSize As Size
    Public Property PageIndex As Integer
    Public Property PageIndex_Start As Integer
    Public Property PageIndex_End As Integer
    Public Property PrintScale As Single
    Public Property PrintIndex As System.Collections.ArrayList
    Public Property MarginSize As Single
    Public Property Phase As String
    Public Property HardMarginX As Single
    Public Property HardMarginY As Single

End Class
