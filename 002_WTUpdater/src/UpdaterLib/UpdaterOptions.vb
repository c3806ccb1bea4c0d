Namespace UpdaterLib

    ''' <summary>
    ''' The update settings that frmOptions edits and frmUpdater reads. UpdateInterval is in days.
    ''' </summary>
    Public Class UpdaterOptions
        ''' <summary>
        ''' Off by default; while it is off, frmOptions shows the prompt box unchecked and disabled
        ''' and the day count disabled.
        ''' </summary>
        Private _IsAutoUpdate As Boolean = False
        ''' <summary>
        ''' Saving with automatic checks off stores False here, even if it was True before.
        ''' </summary>
        Private _IsPromptBeforeUpdateCheck As Boolean = False
        ''' <summary>
        ''' Fifteen days unless set; frmOptions shows this value when the host gives it no options.
        ''' </summary>
        Private _UpdateInterval As Integer = 15

        Public Property IsAutoUpdate() As Boolean
            Get
                Return _IsAutoUpdate
            End Get
            Set(ByVal value As Boolean)
                _IsAutoUpdate = value
            End Set
        End Property

        Public Property IsPromptBeforeUpdateCheck() As Boolean
            Get
                Return _IsPromptBeforeUpdateCheck
            End Get
            Set(ByVal value As Boolean)
                _IsPromptBeforeUpdateCheck = value
            End Set
        End Property

        Public Property UpdateInterval() As Integer
            Get
                Return _UpdateInterval
            End Get
            Set(ByVal value As Integer)
                _UpdateInterval = value
            End Set
        End Property
    End Class
End Namespace
