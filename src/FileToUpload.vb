Imports System.IO

Friend NotInheritable Class FileToUpload

    Public Sub New(data As Stream, fieldName As String, fileName As String, contentType As String)
        Me._data = data
        Me._fieldName = fieldName
        Me._fileName = fileName
        Me._contentType = contentType
    End Sub

    ''' <summary>
    ''' 	Gets or sets the stream containing the file that is to be uploaded.
    ''' </summary>
    Public Property Data As Stream
        Get
            Return _data
        End Get
        Set(value As Stream)
            Me._data = value
        End Set
    End Property

    Private _data As Stream

    ''' <summary>
    ''' 	Gets or sets the name of the field as it is to appear in the MIME header for the file.
    ''' </summary>
    Public Property FieldName As String
        Get
            Return _fieldName
        End Get
        Set(value As String)
            Me._fieldName = value
        End Set
    End Property

    Private _fieldName As String

    ''' <summary>
    ''' 	Gets or sets the name of the file as it is to appear in the MIME header for the file.
    ''' </summary>
    Public Property FileName As String
        Get
            Return _fileName
        End Get
        Set(value As String)
            Me._fileName = value
        End Set
    End Property

    Private _fileName As String

    ''' <summary>
    ''' 	Gets or sets the content type of the file as it is to appear in the MIME header for the file.
    ''' </summary>
    Public Property ContentType As String
        Get
            Return _contentType
        End Get
        Set(value As String)
            Me._contentType = value
        End Set
    End Property

    Private _contentType As String
End Class
