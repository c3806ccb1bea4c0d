Namespace UpdaterLib

    ''' <summary>
    ''' The installed product that frmUpdater checks: ProductName names the feed file, Version and
    ''' BuildDate are compared with the feed's version and datemodified.
    ''' </summary>
    Public Class Updater
        ''' <summary>
        ''' Empty until the host sets it; frmUpdater builds the feed's file name from it, so the
        ''' tests' "Product" is requested as /Product.xml.
        ''' </summary>
        Private _ProductName As String = ""
        ''' <summary>
        ''' Kept as text and compared with the feed's version element; in the tests, a feed with the
        ''' same version counts as newer only when it is dated after the build's day.
        ''' </summary>
        Private _Version As String = ""
        ''' <summary>
        ''' Date.MinValue until set; the example uses the executable's last write time.
        ''' </summary>
        Private _BuildDate As Date = Date.MinValue
        Private _Options As UpdaterOptions = Nothing

        Public Property ProductName() As String
            Get
                Return _ProductName
            End Get
            Set(ByVal value As String)
                _ProductName = value
            End Set
        End Property

        Public Property Version() As String
            Get
                Return _Version
            End Get
            Set(ByVal value As String)
                _Version = value
            End Set
        End Property

        Public Property BuildDate() As Date
            Get
                Return _BuildDate
            End Get
            Set(ByVal value As Date)
                _BuildDate = value
            End Set
        End Property

        ''' <summary>
        ''' Returned as the same object, so frmOptions edits what the host holds; UpdaterTests reads
        ''' the saved values from the instance it passed in.
        ''' </summary>
        Public Property Options() As UpdaterOptions
            Get
                Return _Options
            End Get
            Set(ByVal value As UpdaterOptions)
                _Options = value
            End Set
        End Property
    End Class
End Namespace
