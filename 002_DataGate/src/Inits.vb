''' <summary>
''' Module-level, so one log and one error reporter serve every GestorLigacoes.
''' </summary>
Module Inits

    'a motherofallclasses - a que declara os erros e as preferências
    'tem de ser inicializada antes.
    Public L As New Log
    Public ER As New ErrorReporting

End Module
