Public Class DataAccessLayerUniqueConstraintException
	Inherits DataAccessLayerException

	''' <summary>
	''' Default ctor.
	''' </summary>
	Public Sub New()
	End Sub

	''' <summary>
	''' Ctor with a custom error message.
	''' </summary>
	''' <param name="message">The error message.</param>
	Public Sub New(message As String)
		MyBase.New(message)
	End Sub

	''' <summary>
	''' Ctor with a custom error message and an inner exception.
	''' </summary>
	''' <param name="message">The error message.</param>
	''' <param name="innerException">The inner exception.</param>
	Public Sub New(message As String, innerException As Exception)
		MyBase.New(message, innerException)
	End Sub

End Class

Public Class DataAccessLayerLoginException
	Inherits DataAccessLayerException

	''' <summary>
	''' Default ctor.
	''' </summary>
	Public Sub New()
	End Sub

	''' <summary>
	''' Ctor with a custom error message.
	''' </summary>
	''' <param name="message">The error message.</param>
	Public Sub New(message As String)
		MyBase.New(message)
	End Sub

	''' <summary>
	''' Ctor with a custom error message and an inner exception.
	''' </summary>
	''' <param name="message">The error message.</param>
	''' <param name="innerException">The inner exception.</param>
	Public Sub New(message As String, innerException As Exception)
		MyBase.New(message, innerException)
	End Sub

End Class

Public Class DataAccessLayerForeignKeyException
	Inherits DataAccessLayerException

	''' <summary>
	''' Default ctor.
	''' </summary>
	Public Sub New()
	End Sub

	''' <summary>
	''' Ctor with a custom error message.
	''' </summary>
	''' <param name="message">The error message.</param>
	Public Sub New(message As String)
		MyBase.New(message)
	End Sub

	''' <summary>
	''' Ctor with a custom error message and an inner exception.
	''' </summary>
	''' <param name="message">The error message.</param>
	''' <param name="innerException">The inner exception.</param>
	Public Sub New(message As String, innerException As Exception)
		MyBase.New(message, innerException)
	End Sub

End Class

Public Class DataAccessLayerDeadLockException
       Inherits DataAccessLayerException

       ''' <summary>
	''' Default ctor.
	''' </summary>
	Public Sub New()
       End Sub

       ''' <summary>
       ''' Ctor with a custom error message.
       ''' </summary>
       ''' <param name="message">The error message.</param>
       Public Sub New(message As String)
           MyBase.New(message)
       End Sub

       ''' <summary>
       ''' Ctor with a custom error message and an inner exception.
       ''' </summary>
       ''' <param name="message">The error message.</param>
       ''' <param name="innerException">The inner exception.</param>
       Public Sub New(message As String, innerException As Exception)
           MyBase.New(message, innerException)
       End Sub

   End Class
