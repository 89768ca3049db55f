Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports TemplateMatching.CxTypes

Public Class CvTypes


#Region "Public Enumerations"

	''' <summary>
	''' Field order and Pack:=4 must match the native layout. Reordering, inserting or resizing a
	''' field shifts every later offset. The IntPtr fields change size with process bitness.
	''' </summary>
	<StructLayout(LayoutKind.Sequential, Pack:=4)> _
	Public Structure CvHaarClassifierCascade
		Public flags As Integer
		Public count As Integer                             ' number of stages in cascade
		''' <summary>
		''' CvSize is embedded inline, so its own layout is part of this structure's offsets.
		''' </summary>
		Public orig_window_size As CxTypes.CvSize    ' original object size (the cascade is trained for)
		Public real_window_size As CxTypes.CvSize    ' current object size
		Public scale As Double                      ' current scaling factor
		Public stage_classifier As IntPtr                   ' array of stage classifiers
		Public hid_cascade As IntPtr                        ' hidden optimized representation of the cascade, created by cvSetImagesForHaarClassifierCascade
	End Structure

	<StructLayout(LayoutKind.Sequential, Pack:=4)> _
	Public Structure CvHaarStageClassifier
		Public count As Integer                             ' number of classifiers in the cascade stage
		Public threshold As Single                          ' threshold for the boosted classifier
		Public classifier As IntPtr                         ' array of classifiers
		''' <summary>
		''' next, child and parent are Integer, not IntPtr, so they stay 4 bytes in both 32-bit and
		''' 64-bit processes.
		''' </summary>
		Public [next] As Integer
		Public child As Integer
		Public parent As Integer
	End Structure

	Public Enum CvFilter
		''' <summary>
		''' The value is passed straight to native code and must equal the library's own constant.
		''' </summary>
		CV_GAUSSIAN_5x5 = 7
	End Enum

	''' <summary>
	''' Cdecl must match how the native library calls back. The delegate must stay referenced for as
	''' long as native code can invoke it.
	''' </summary>
	<UnmanagedFunctionPointer(CallingConvention.Cdecl)> _
	Public Delegate Function CvDistanceFunction(ByRef a As Single, ByRef b As Single, userparam As IntPtr) As Single

	'  Retrieves only the extreme outer contours
	Public Shared ReadOnly CV_RETR_EXTERNAL As Integer = 0
	' retrieves all of the contours and puts them in the list
	Public Shared ReadOnly CV_RETR_LIST As Integer = 1
	' retrieves all of the contours and organizes them into two-level hierarchy: on the top level are the external boundaries of the components, on the second level are the boundaries of the holes
	Public Shared ReadOnly CV_RETR_CCOMP As Integer = 2
	' retrieves all of the contours and reconstructs full hierarchy of nested contours
	Public Shared ReadOnly CV_RETR_TREE As Integer = 3

	''' <summary>
	''' Contour approximation methods; the numbering must match the native enumeration.
	''' </summary>
	Public Shared ReadOnly CV_CHAIN_CODE As Integer = 0
	Public Shared ReadOnly CV_CHAIN_APPROX_NONE As Integer = 1
	Public Shared ReadOnly CV_CHAIN_APPROX_SIMPLE As Integer = 2
	Public Shared ReadOnly CV_CHAIN_APPROX_TC89_L1 As Integer = 3
	Public Shared ReadOnly CV_CHAIN_APPROX_TC89_KCOS As Integer = 4

	''' <summary>
	''' Continues the approximation numbering after TC89_KCOS.
	''' </summary>
	Public Shared ReadOnly CV_LINK_RUNS As Integer = 5

	Public Shared ReadOnly CV_SUBDIV2D_VIRTUAL_POINT_FLAG As Integer = &H40000000

	'===============================================================================
	'
	'                      Distance Transform
	'
	'===============================================================================

	Public Shared ReadOnly CV_DIST_USER As Integer = -1     ' User defined distance
	Public Shared ReadOnly CV_DIST_L1 As Integer = 1        ' distance = |x1-x2| + |y1-y2|
	Public Shared ReadOnly CV_DIST_L2 As Integer = 2        ' the simple euclidean distance
	Public Shared ReadOnly CV_DIST_C As Integer = 3         ' distance = max(|x1-x2|,|y1-y2|)
	Public Shared ReadOnly CV_DIST_L12 As Integer = 4       ' L1-L2 metric: distance = 2(sqrt(1+x*x/2) - 1))
	Public Shared ReadOnly CV_DIST_FAIR As Integer = 5      ' distance = c^2(|x|/c-log(1+|x|/c)), c = 1.3998
	Public Shared ReadOnly CV_DIST_WELSCH As Integer = 6     ' distance = c^2/2(1-exp(-(x/c)^2)), c = 2.9846
	Public Shared ReadOnly CV_DIST_HUBER As Integer = 7     ' distance = |x|<c ? x^2/2 : c(|x|-c/2), c=1.345

	Public Shared ReadOnly CV_HAAR_MAGIC_VAL As Integer = &H42500000
	Public Shared ReadOnly CV_TYPE_NAME_HAAR As String = "opencv-haar-classifier"
	Public Shared ReadOnly CV_HAAR_FEATURE_MAX As Integer = 3

#End Region

End Class
