''' <summary>
''' Holds two strings as one value, usable only inside this assembly; both properties are public.
''' </summary>
Friend Structure StringPair
    Public Property FirstText As String

    Property SecondText As String

End Structure
