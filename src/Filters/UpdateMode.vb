Namespace Filters
''' <summary>
''' Reflects the way to select the entities to updated
''' </summary>
Public Enum UpdateMode

    ''' <summary>
    ''' Any repetition(s)
    ''' </summary>
    None

    ''' <summary>
    ''' Any repetition(s) on the selected reference dates
    ''' </summary>
    ByLastUpdate

    ''' <summary>
    ''' Any repetition(s) that have not any publication
    ''' </summary>
    ByNotExisted

    ''' <summary>
    ''' Any repetition(s) that have at least one publication
    ''' </summary>
    ByExisted

End Enum
End Namespace
