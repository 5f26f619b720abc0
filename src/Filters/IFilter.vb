Namespace Filters
''' <summary>
''' This common interface is required for every object that allows to *Filter values
''' </summary>
''' <remarks>Refer to <see cref="Thebe.Filters.ItemFilters"/> for default package</remarks>
Public Interface IFilter

    ''' <summary>
    ''' Determines whether customizing is allowed (CheckBox filter)
    ''' </summary>
    ReadOnly Property EnablesCheckBoxFilter As Boolean
    ''' <summary>
    ''' Determines whether a selection has to be made (ComboBox filter)
    ''' </summary>
    ReadOnly Property EnablesComboBoxFilter As Boolean
    ''' <summary>
    ''' Determines whether keywords are required for customization (TextBox filter)
    ''' </summary>
    ReadOnly Property EnablesTextBoxFilter As Boolean

    ''' <summary>
    ''' Determines whether should be in selectable collection
    ''' </summary>
    ReadOnly Property IsSelectable As Boolean

End Interface
End Namespace
