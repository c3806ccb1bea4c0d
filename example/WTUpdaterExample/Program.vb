Imports System.IO
Imports System.Reflection
Imports WTUpdater.Errors
Imports WTUpdater.UpdaterLib

''' <summary>
''' The host program's part: WTUpdaterExample options|check [language file]
''' </summary>
Module Program
    ''' <summary>
    ''' Exit codes are 2 for bad usage, 1 for a language file that fails to load, and 0 after either
    ''' dialog closes, whatever its result.
    ''' </summary>
    Function Main(ByVal vArgs As String()) As Integer
        If vArgs.Length < 1 OrElse (vArgs(0) <> "options" AndAlso vArgs(0) <> "check") Then
            Console.WriteLine("Usage: WTUpdaterExample options|check [language file]")
            Return 2
        End If

        ' Globals.Language is set only after LoadLanguage returns True, so a failed file leaves
        ' the forms untranslated and the program stops.
        If vArgs.Length > 1 Then
            Dim mLanguage As New WTLanguageManager.Classes.Language
            If Not mLanguage.LoadLanguage(vArgs(1)) Then
                Console.WriteLine("Language file not loaded: " & vArgs(1))
                Return 1
            End If
            WTUpdater.Language = mLanguage
        End If

        Dim mAssembly As Assembly = Assembly.GetExecutingAssembly()
        Dim mUpdater As New Updater
        mUpdater.ProductName = "WTUpdaterExample"
        mUpdater.Version = mAssembly.GetName().Version.ToString()
        ' frmUpdater compares this timestamp with the feed's datemodified when the versions match.
        mUpdater.BuildDate = File.GetLastWriteTime(mAssembly.Location)
        ' Both flags are on and UpdateInterval keeps its default of 15, so the check dialog
        ' prompts before contacting the feed.
        mUpdater.Options = New UpdaterOptions
        mUpdater.Options.IsAutoUpdate = True
        mUpdater.Options.IsPromptBeforeUpdateCheck = True
        Dim mErrorReporting As New ErrorReporting

        Dim mResult As DialogResult
        ' Each branch gets the same options object and error list, so the lines below print what
        ' the dialog left behind: values saved by frmOptions and errors caught by either form.
        If vArgs(0) = "options" Then
            Dim mForm As New WTUpdater.frmOptions
            mForm.Options = mUpdater.Options
            mForm.ErrorReporting = mErrorReporting
            mResult = mForm.ShowDialog()
        Else
            Dim mForm As New WTUpdater.frmUpdater
            mForm.Updater = mUpdater
            mForm.ErrorReporting = mErrorReporting
            mResult = mForm.ShowDialog()
        End If

        Console.WriteLine("Result: " & mResult.ToString())
        Console.WriteLine("IsAutoUpdate: " & mUpdater.Options.IsAutoUpdate)
        Console.WriteLine("IsPromptBeforeUpdateCheck: " & mUpdater.Options.IsPromptBeforeUpdateCheck)
        Console.WriteLine("UpdateInterval: " & mUpdater.Options.UpdateInterval)
        For Each mLog As ErrorLog In mErrorReporting.ErrorLogs
            Console.WriteLine("Error in " & mLog.SourceName & ": " & mLog.Error)
        Next
        Return 0
    End Function
End Module
