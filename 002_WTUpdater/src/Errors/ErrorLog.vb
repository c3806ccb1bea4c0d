' Holds one logged error (message, time and source name) in a shape for XmlSerializer, which
' writes the message as CDATA in an errordata element and skips the plain Error property. Error
' and ErrorCDATA read and write the same backing string.
Imports System
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization

Namespace Errors

    <Serializable()> Public Class ErrorLog
        Private _Error As String = ""
        Private _ErrorCDATA As XmlCDataSection = Nothing
        Private _ErrorDate As DateTime = DateTime.MinValue
        Private _SourceName As String = ""

        <XmlIgnore()> Public Property [Error]() As String
            Get
                Return _Error
            End Get
            Set(ByVal value As String)
                _Error = value
            End Set
        End Property

        ''' <summary>
        ''' Each read builds a new CDATA node from the current message, so a change made through
        ''' Error is what gets serialized. The setter copies the node's text back into the message.
        ''' </summary>
        <Browsable(False), XmlElement("errordata")> Public Property ErrorCDATA() As XmlCDataSection
            Get
                Dim doc As New XmlDocument
                _ErrorCDATA = doc.CreateCDataSection(_Error)
                Return _ErrorCDATA
            End Get
            Set(ByVal value As XmlCDataSection)
                _ErrorCDATA = value
                _Error = _ErrorCDATA.Value
            End Set
        End Property

        Public Property ErrorDate() As DateTime
            Get
                Return _ErrorDate
            End Get
            Set(ByVal value As DateTime)
                _ErrorDate = value
            End Set
        End Property

        Public Property SourceName() As String
            Get
                Return _SourceName
            End Get
            Set(ByVal value As String)
                _SourceName = value
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer needs this parameterless constructor to rebuild an instance when reading.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal vError As String, ByVal vErrorDate As DateTime, ByVal vSourceName As String)
            MyBase.New()

            _Error = vError
            _ErrorDate = vErrorDate
            _SourceName = vSourceName
        End Sub
    End Class
End Namespace
