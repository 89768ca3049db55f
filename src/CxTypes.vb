''' <summary>
''' Lays out CvSize sequentially with 4-byte packing, so width is at offset 0 and height at 4.
''' </summary>
Public Class CxTypes

	<StructLayout(LayoutKind.Sequential, Pack:=4)> _
	Public Structure CvSize
		Public width As Integer
		Public height As Integer
	End Structure

End Class
