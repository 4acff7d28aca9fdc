''' <summary>
''' Base class with empty default implementations of the code generation members.
''' </summary>
Public MustInherit Class VB6ObjectSupportBase

	Public Overridable Function GenerateEpilogueCode(info As Object) As String
		Return ""
	End Function

	Public Overridable Function GeneratePropertyCode(info As Object) As String
		Return ""
	End Function

	''' <summary>
	''' nestedXml is neither read nor assigned here. Overriding the single-argument overload is
	''' enough to change both.
	''' </summary>
	Public Overridable Function GeneratePropertyCode(info As Object, ByRef nestedXml As String) As String
		Return GeneratePropertyCode(info)
	End Function

	Public Overridable Function ParseProperties(info As Object) As Object
		Return Nothing
	End Function

End Class
