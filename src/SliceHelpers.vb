''' <summary>
''' Methoden für Teilbereiche von Texten und Arrays.
''' </summary>
Friend Module SliceHelpers
    ''' <summary>
    ''' Gibt einen Teil des Textes zurück.
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <param name="startIndex">Der erste Index des Zeichens, welches zurückgegeben werden soll.</param>
    ''' <param name="endIndex">Der Index hinter dem letzten Zeichen, welches zurückgegeben werden soll. Ist dieser Wert negativ, wird dieser vom Ende abgezogen.</param>
    Public Function MidString(text As String, startIndex As Integer, endIndex As Integer) As String
        If endIndex < 0 Then
            endIndex = (text.Length + endIndex)
        End If
        Dim l = endIndex - startIndex
        Return text.Substring(startIndex, l)
    End Function

    ''' <summary>
    ''' Gibt einen Teil eines Arrays zurück.
    ''' </summary>
    ''' <typeparam name="T">Arraytyp</typeparam>
    ''' <param name="items">Array</param>
    ''' <param name="startIndex">Index des ersten Elements im Array, welches zurückgegeben werden soll.</param>
    ''' <param name="endIndex">Index hinter dem letzten Element im Array, welches zurückgegeben werden soll. Ist dieser Wert negativ, wird dieser vom Ende abgezogen.</param>
    Public Function MidArray(Of T)(items As T(), startIndex As Integer, endIndex As Integer) As T()
        If endIndex < 0 Then
            endIndex = (items.Length + endIndex)
        End If
        Dim l = endIndex - startIndex
        Dim n(l - 1) As T
        For index = 0 To l - 1
            n(index) = items(index + startIndex)
        Next
        Return n
    End Function

    ''' <summary>
    ''' Gibt einen Teil eines Arrays zurück.
    ''' </summary>
    ''' <typeparam name="T">Arraytyp</typeparam>
    ''' <param name="items">Array</param>
    ''' <param name="startIndex">Index des ersten Elements im Array, welches zurückgegeben werden soll.</param>
    Public Function TailArray(Of T)(items As T(), startIndex As Integer) As T()
        Return MidArray(items, startIndex, items.Length)
    End Function
End Module
