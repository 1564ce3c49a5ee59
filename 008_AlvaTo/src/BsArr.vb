''' <summary>
''' Plain data holders: BsClass pairs two strings that start empty, and BsArr wraps a list of them
''' that starts empty.
''' </summary>
Public Class BsClass
	Public Sub New()
		Bu = ""
		Zi = ""
	End Sub
	Public Property Bu As String
	Public Property Zi As String

End Class

Public Class BsArr
	Public Sub New()
		BsLi = New List(Of BsClass)
	End Sub
	Public Property BsLi As List(Of BsClass)
End Class
