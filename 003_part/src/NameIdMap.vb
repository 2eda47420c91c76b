''' <summary>
''' Holds one assembly-wide table mapping string keys to integers.
''' </summary>
Friend Class NameIdMap
    ''' <summary>
    ''' Has no initializer, so it is Nothing until assigned.
    ''' </summary>
    Friend Shared IdsByName As Dictionary(Of String, Integer)

End Class
