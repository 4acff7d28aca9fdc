Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports VBLibrary.Events

<VB6Object("VB.Menu***", IgnoreMembers:="WindowList", DefaultMember:="Enabled"), ToolboxItem(False)> Public Class VB6MenuSeparator
	Inherits ToolStripSeparator
	Implements IVB6Component

#Region "GENERATED CODE: DO NOT EDIT"
	Public Shared Widening Operator CType(ByVal obj As VB6MenuSeparator) As VB6Variant
		Return VB6Variant.ConvertFromType(obj)
	End Operator

	Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6MenuSeparator
		Return VB6Variant.ConvertToType(Of VB6MenuSeparator)(var)
	End Operator

#End Region

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows Property Caption() As String
		Get
			Return "-"
		End Get
		Set(ByVal value As String)
			' DO NOTHING
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public ReadOnly Property Index() As Short Implements IVB6Component.Index
		Get
			Return VB6Utils.GetControlIndex(Me)
		End Get
	End Property

	Public Shadows Property Name() As String Implements IVB6Component.Name
		Get
			Return MyBase.Name
		End Get
		Set(ByVal value As String)
			MyBase.Name = value
		End Set
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows ReadOnly Property Parent() As Object Implements IVB6Component.Parent
		Get
			' return the parent object of the menu item
			Return VB6Menu.GetMenuParent(Me)
		End Get
	End Property
End Class
