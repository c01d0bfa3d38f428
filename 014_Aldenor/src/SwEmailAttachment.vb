' Holds one email attachment as a file name, its raw bytes and a file type string.
' SwEmailAttachmentList is a plain generic list of them and adds nothing beyond List(Of
' SwEmailAttachment).
Imports System.Collections.Generic

Public Class SwEmailAttachment
	Dim mvarFileName As String
	Dim mvarFileData As Byte()
	Dim mvarFileType As String

	Public Sub New()
	End Sub

	Public Property FileName() As String
		Get
			Return mvarFileName
		End Get
		Set(ByVal value As String)
			mvarFileName = value
		End Set
	End Property

	Public Property FileData() As Byte()
		Get
			Return mvarFileData
		End Get
		Set(ByVal value As Byte())
			mvarFileData = value
		End Set
	End Property

	Public Property FileType() As String
		Get
			Return mvarFileType
		End Get
		Set(ByVal value As String)
			mvarFileType = value
		End Set
	End Property
End Class

Public Class SwEmailAttachmentList
	Inherits List(Of SwEmailAttachment)

	Public Sub New()
		MyBase.New()
	End Sub
End Class
