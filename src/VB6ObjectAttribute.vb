Imports System.Reflection
Imports System.Runtime.ConstrainedExecution
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices

''' <summary>
''' Indicates that a class or interface represents a COM VB6 class or interface.
''' </summary>
<System.AttributeUsage(System.AttributeTargets.Class Or System.AttributeTargets.Struct Or System.AttributeTargets.Enum Or System.AttributeTargets.Interface)> _
Public Class VB6ObjectAttribute
	Inherits Attribute

	#Region "Properties"

#Region "Private Fields"

	''' <summary>
	''' Fields other than _DefaultMember and _MappingType start as "" so that an attribute that
	''' never sets them reads back "" rather than Nothing. Their setters, except IgnoreMembers,
	''' store Nothing if Nothing is assigned.
	''' </summary>
	Private _DefaultMember As String
	Private _DefaultPropertyValues As String = ""
	Private _DependsOnAssemblies As String = ""
	Private _DependsOnComClasses As String = ""
	Private _InheritedMembers As String = ""
	Private _MappingType As Type
	Private _Priority As Integer
	Private _TranslateEvents As String = ""
	Private _TranslateMembers As String = ""
	Private _TranslateProperties As String = ""
	Private _TreatAsEnum As Boolean
	Private _TypeLibrary As String = ""
	Private _TypeLibraryNamespace As String = ""
	''' <summary>
	''' Set only by the constructor, so it is never Nothing or empty.
	''' </summary>
	Private ReadOnly _typeName As String = ""

#End Region

#Region "Public Properties"

	''' <summary>
	''' Creates a new instance of the VB6ObjectAttribute class.
	''' </summary>
	Public Sub New(ByVal typeName As String)
		' A type name is required because AlternateName falls back to it, so both Nothing and
		' "" are rejected.
		If String.IsNullOrEmpty(typeName) Then _
			Throw New ArgumentException("TypeName can't be empty or null")
		_typeName = typeName
	End Sub

	''' <summary>
	''' Nothing means "not set"; the getter then substitutes TypeName.
	''' </summary>
	Private _alternateName As String

	''' <summary>
	''' The alternate name of the type.
	''' </summary>
	Public Property AlternateName() As String
		Get
			' The fallback is copied into the field on first read. Assigning Nothing later
			' restores the fallback, but assigning "" keeps "".
			If _alternateName Is Nothing Then _
				_alternateName = TypeName
			Return _alternateName
		End Get
		Set(ByVal value As String)
			_alternateName = value
		End Set
	End Property

	''' <summary>
	''' The default member name for the type.
	''' </summary>
	Public Property DefaultMember() As String
		Get
			Return _DefaultMember
		End Get
		Set(ByVal value As String)
			_DefaultMember = value
		End Set
	End Property

	''' <summary>
	''' A list of my default property values.
	''' </summary>
	Public Property DefaultPropertyValues() As String
		Get
			Return _DefaultPropertyValues
		End Get
		Set(ByVal value As String)
			_DefaultPropertyValues = value
		End Set
	End Property

	''' <summary>
	''' The list of assemblies that I depend on.
	''' </summary>
	Public Property DependsOnAssemblies() As String
		Get
			Return _DependsOnAssemblies
		End Get
		Set(ByVal value As String)
			_DependsOnAssemblies = value
		End Set
	End Property

	''' <summary>
	''' The list of COM components that my code depends on.
	''' </summary>
	Public Property DependsOnComClasses() As String
		Get
			Return _DependsOnComClasses
		End Get
		Set(ByVal value As String)
			_DependsOnComClasses = value
		End Set
	End Property

	''' <summary>
	''' Starts as "" like the other list fields; the setter below runs its input through
	''' Functions.FixNullString.
	''' </summary>
	Private _ignoreMembers As String = ""

	''' <summary>
	''' The list of methods and properties that should be ignored.
	''' </summary>
	Public Property IgnoreMembers() As String
		Get
			Return _ignoreMembers
		End Get
		Set(ByVal value As String)
			' This is the only setter here that passes its value through
			' Functions.FixNullString; the other list setters store the value unchanged.
			_ignoreMembers = Functions.FixNullString(value)
		End Set
	End Property

	''' <summary>
	''' The list of methods and properties that are always present on
	''' the type due to inheritance.
	''' </summary>
	Public Property InheritedMembers() As String
		Get
			Return _InheritedMembers
		End Get
		Set(ByVal value As String)
			_InheritedMembers = value
		End Set
	End Property

	''' <summary>
	''' Target type to which the type should be mapped during conversion.
	''' </summary>
	Public Property MappingType() As Type
		Get
			Return _MappingType
		End Get
		Set(ByVal value As Type)
			' Nothing when unset; the attribute does not check that the type is compatible
			' with the VB6 type.
			_MappingType = value
		End Set
	End Property

	''' <summary>
	''' The priority of the type.
	''' </summary>
	Public Property Priority() As Integer
		Get
			' Defaults to 0 when the attribute does not set it.
			Return _Priority
		End Get
		Set(ByVal value As Integer)
			_Priority = value
		End Set
	End Property

	''' <summary>
	''' The list of events that need to be fired as VB6 events.
	''' </summary>
	Public Property TranslateEvents() As String
		Get
			Return _TranslateEvents
		End Get
		Set(ByVal value As String)
			_TranslateEvents = value
		End Set
	End Property

	''' <summary>
	''' The list of members that need to be translated as VB6
	''' members with custom names (aliases).
	''' </summary>
	Public Property TranslateMembers() As String
		Get
			Return _TranslateMembers
		End Get
		Set(ByVal value As String)
			_TranslateMembers = value
		End Set
	End Property

	''' <summary>
	''' The list of properties that need to be translated as
	''' VB6 properties with custom names (Property Let, Property Get)
	''' </summary>
	Public Property TranslateProperties() As String
		Get
			Return _TranslateProperties
		End Get
		Set(ByVal value As String)
			_TranslateProperties = value
		End Set
	End Property

	''' <summary>
	''' Should my type be translated as a VB6 Enum?
	''' </summary>
	Public Property TreatAsEnum() As Boolean
		Get
			Return _TreatAsEnum
		End Get
		Set(ByVal value As Boolean)
			_TreatAsEnum = value
		End Set
	End Property

	''' <summary>
	''' The name of the VB6 type library from which my type comes
	''' </summary>
	Public Property TypeLibrary() As String
		Get
			Return _TypeLibrary
		End Get
		Set(ByVal value As String)
			_TypeLibrary = value
		End Set
	End Property

	''' <summary>
	''' The .NET namespace in which the type library's types are mapped
	''' </summary>
	Public Property TypeLibraryNamespace() As String
		Get
			Return _TypeLibraryNamespace
		End Get
		Set(ByVal value As String)
			_TypeLibraryNamespace = value
		End Set
	End Property

	''' <summary>
	''' The name of the VB6 object represented by this type.
	''' </summary>
	Public ReadOnly Property TypeName() As String
		Get
			Return _typeName
		End Get
	End Property

#End Region

	#End Region

End Class
