''' <summary>
''' 数据库中的一张图片: its ID, name, address and dimensions ("width*height").
''' </summary>
Public Class DBImage
    Private _ID As Integer
    Private _Name As String
    Private _ImageUrl As String
    ''' <summary>
    ''' Kept as the given text and never parsed here.
    ''' </summary>
    Private _Dimensions As String

    ''' <summary>
    ''' Stores the values exactly as passed, without checks, so a Nothing string stays Nothing.
    ''' </summary>
    Public Sub New(ByVal id As Integer, ByVal name As String, ByVal imageUrl As String, ByVal dimensions As String, ByVal size As Integer)
        _ID = id
        _Name = name
        _ImageUrl = imageUrl
        _Dimensions = dimensions
    End Sub

    ''' <summary>
    ''' Each property only reads its field, and only the constructor writes the fields, so an
    ''' instance's values stay fixed after creation.
    ''' </summary>
    Public ReadOnly Property ID() As Integer
        Get
            Return _ID
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    Public ReadOnly Property ImageUrl() As String
        Get
            Return _ImageUrl
        End Get
    End Property

    ''' <summary>
    ''' "width*height", e.g. "800*600".
    ''' </summary>
    Public ReadOnly Property Dimensions() As String
        Get
            Return _Dimensions
        End Get
    End Property
End Class
