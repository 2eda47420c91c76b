''' <summary>
''' Pairs an array of Single values with a text label; copies of this structure share the same
''' array.
''' </summary>
Structure FloatSeries


    Public Property Values As Single()

    Public Property Label As String

End Structure
