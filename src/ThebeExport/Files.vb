' Holds the fixed report file names that ReportCollection uses both to build its report items and
' to look them up again by name.
Imports System.Runtime.CompilerServices

Namespace ThebeExport

    Public Structure Files

        Public Shared ReadOnly Property MittelGesamt As String
            Get
                Return "MittelGesamt.lst"
            End Get
        End Property

        Public Shared ReadOnly Property Anwendungsbestimmungen As String
            Get
                Return "Anwendungsbestimmungen.lst"
            End Get
        End Property

        Public Shared ReadOnly Property Resistenzgruppen As String
            Get
                Return "Resistenzgruppen.lst"
            End Get
        End Property

        Public Shared ReadOnly Property Schutzausruestung As String
            Get
                ' This name does not match the property name, so lookups must go through this
                ' property and not a guessed file name.
                Return "PersSchutz.lst"
            End Get
        End Property

        Public Shared ReadOnly Property Wiederbetretungsfristen As String
            Get
                Return "Wiederbetretung.lst"
            End Get
        End Property

    End Structure

End Namespace
