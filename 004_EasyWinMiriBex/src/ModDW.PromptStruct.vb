' Groups prompt text, a message box default-button choice and one untyped value into a single
' structure so they can be handed around together.
Imports Easy.Win.EasySafe
Imports Easy.Win.EasyClass
Imports Easy.Win.EasyCommon
Imports Easy.Win.EasyControl
Imports Easy.Win.EasyString
Imports Easy.Win.EasyWhere
Imports Easy.Win.EasyFile
Imports Easy.Win.EasyDate
Imports Easy.Win.EasyControl.EasyFilter
Imports Easy.Win.EasyControl.EasyGrid
Imports Easy.Win.EasyControl.EasyGrid.EasyFlexGrid
Imports Easy.Win.FC.EasyBarcode
Imports Easy.Win.Input.Card
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyFinger
Imports Easy.Win.EasyPrint
Imports Easy.Win.EasyOutlook
Imports Easy.Win.EasyLabel
Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid
Imports Easy.Win.EasyMsg

Partial Module ModDW

#Region "Struct"
	''' <summary>
	''' As a value type, assigning or passing it copies all three fields.
	''' </summary>
	Public Structure PromptStruct
		''' <summary>
		''' Unset, this is Nothing rather than an empty string.
		''' </summary>
		Public PromptText As String
		''' <summary>
		''' Unset, this holds the enum's zero value, Button1.
		''' </summary>
		Public DefaultButton As MessageBoxDefaultButton
		''' <summary>
		''' Typed as Object, so readers must cast it before use.
		''' </summary>
		Public obj As Object
	End Structure
#End Region

End Module
