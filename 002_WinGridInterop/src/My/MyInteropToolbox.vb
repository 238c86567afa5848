Option Strict On
Option Explicit On

Imports Microsoft.InteropFormTools

Namespace My
<HideModuleName()> _
Friend Module MyInteropToolbox
	''' <summary>
	''' Created once with the module and shared by every caller; the property never replaces it.
	''' </summary>
	Private _toolbox As New InteropToolbox()
	Public ReadOnly Property InteropToolbox() As InteropToolbox
		Get
			Return _toolbox
		End Get
	End Property
End Module
End Namespace
