''' <summary>
''' Process-wide logging and error preferences, read and set through GestorLigacoes properties.
''' </summary>
Module Prefs

    Public EscreverLog As Boolean = True
    Public EscreverErrosNoLog As Boolean = True
    Public ErroPers As String = ""
    Public LancarEx As Boolean = False
    Public LancarExDB As Boolean = False

End Module
