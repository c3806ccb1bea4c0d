''' <summary>
''' Set by the host program; frmOptions translates itself through it when it is not Nothing.
''' </summary>
Public Module Globals
    Public Language As WTLanguageManager.Classes.Language = Nothing
End Module
