' Each test calls OpenCV's C API from libopencv-imgproc406, as a caller of these types does.
Public Class CvTypesTests

	Const CV_8UC1 As Integer = 0
	Const CV_32FC1 As Integer = 5

	Declare Function cvCreateMat Lib "libopencv_core.so.406" (rows As Integer, cols As Integer, type As Integer) As IntPtr
	Declare Sub cvSetReal2D Lib "libopencv_core.so.406" (arr As IntPtr, idx0 As Integer, idx1 As Integer, value As Double)
	Declare Function cvGetReal2D Lib "libopencv_core.so.406" (arr As IntPtr, idx0 As Integer, idx1 As Integer) As Double
	Declare Function cvCalcEMD2 Lib "libopencv_imgproc.so.406" (signature1 As IntPtr, signature2 As IntPtr, distanceType As Integer, distanceFunc As CvTypes.CvDistanceFunction, costMatrix As IntPtr, flow As IntPtr, lowerBound As IntPtr, userdata As IntPtr) As Single
	Declare Sub cvDistTransform Lib "libopencv_imgproc.so.406" (src As IntPtr, dst As IntPtr, distanceType As Integer, maskSize As Integer, mask As IntPtr, labels As IntPtr, labelType As Integer)
	Declare Function cvCreateMemStorage Lib "libopencv_core.so.406" (blockSize As Integer) As IntPtr
	Declare Function cvFindContours Lib "libopencv_imgproc.so.406" (image As IntPtr, storage As IntPtr, ByRef firstContour As IntPtr, headerSize As Integer, mode As Integer, method As Integer, offset As Long) As Integer
	Declare Sub cvPyrDown Lib "libopencv_imgproc.so.406" (src As IntPtr, dst As IntPtr, filter As CvTypes.CvFilter)

	' A matrix of the given rows, filled row by row with the values.
	Private Shared Function Mat(rows As Integer, type As Integer, ParamArray values As Double()) As IntPtr
		' The column count is values per row by integer division, so the number of values should
		' be a multiple of rows; for example, 2 rows and 4 values give 2 columns.
		Dim cols = values.Length \ rows
		Dim m = cvCreateMat(rows, cols, type)
		For i = 0 To values.Length - 1
			' i \ cols gives the row and i Mod cols the column, so value 3 of a 2x2 lands at (1,
			' 1).
			cvSetReal2D(m, i \ cols, i Mod cols, values(i))
		Next
		Return m
	End Function

	<Fact>
	Public Sub HaarStructuresSitAtOpenCvOffsets()
		Dim cascade = {"flags", "count", "orig_window_size", "real_window_size", "scale", "stage_classifier", "hid_cascade"}
		' Offsets after a pointer-sized field are written in terms of IntPtr.Size, so the same
		' expectations check both 32-bit and 64-bit layouts.
		Assert.Equal({0, 4, 8, 16, 24, 32, 32 + IntPtr.Size}, cascade.Select(Function(f) Marshal.OffsetOf(Of CvTypes.CvHaarClassifierCascade)(f).ToInt32()))
		Dim stage = {"count", "threshold", "classifier", "next", "child", "parent"}
		Assert.Equal({0, 4, 8, 8 + IntPtr.Size, 12 + IntPtr.Size, 16 + IntPtr.Size}, stage.Select(Function(f) Marshal.OffsetOf(Of CvTypes.CvHaarStageClassifier)(f).ToInt32()))
		' CvSize must be two unpadded Integers, which the cascade offsets 8 and 16 above also rely
		' on.
		Assert.Equal(8, Marshal.SizeOf(Of CxTypes.CvSize)())
		Assert.Equal(4, Marshal.OffsetOf(Of CxTypes.CvSize)("height").ToInt32())
	End Sub

	<Fact>
	Public Sub DistanceCallbackMakesTheEarthMoversDistance()
		' This is a non-zero pointer that the callback records, so the test can check that
		' cvCalcEMD2 passes its userdata to every call unchanged.
		Dim userdata = New IntPtr(42)
		Dim handed As New List(Of IntPtr)
		Dim distance As CvTypes.CvDistanceFunction = Function(ByRef a As Single, ByRef b As Single, param As IntPtr)
			handed.Add(param)
			Return Math.Abs(a - b)
		End Function
		' Each row is weight then coordinate: mass 1 at 0 and 4 against mass 1 at 1 and 6. The
		' cheapest flow moves 0 to 1 (cost 1) and 4 to 6 (cost 2), which is 3 over total weight 2,
		' giving 1.5.
		Dim result = cvCalcEMD2(Mat(2, CV_32FC1, 1, 0, 1, 4), Mat(2, CV_32FC1, 1, 1, 1, 6), CvTypes.CV_DIST_USER, distance, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, userdata)
		Assert.Equal(1.5F, result)
		Assert.NotEmpty(handed)
		Assert.All(handed, Sub(p) Assert.Equal(userdata, p))
	End Sub

	<Fact>
	Public Sub ConstantsPickOpenCvOperations()
		Dim image = Mat(3, CV_8UC1, 1, 1, 1, 1, 0, 1, 1, 1, 1)
		Dim distances = cvCreateMat(3, 3, CV_32FC1)
		' The only zero pixel is the centre, so corner (0,0) is 1 + 1 = 2 away under L1 but max(1,
		' 1) = 1 under the chessboard metric, which tells the two constants apart.
		cvDistTransform(image, distances, CvTypes.CV_DIST_L1, 3, IntPtr.Zero, IntPtr.Zero, 0)
		Assert.Equal(2.0, cvGetReal2D(distances, 0, 0))
		cvDistTransform(image, distances, CvTypes.CV_DIST_C, 3, IntPtr.Zero, IntPtr.Zero, 0)
		Assert.Equal(1.0, cvGetReal2D(distances, 0, 0))
		' A square ring: an outer contour of 8 pixels, 4 of them corners, around a hole. 128 is at least sizeof(CvContour).
		Dim ring = Mat(5, CV_8UC1, 0, 0, 0, 0, 0, 0, 1, 1, 1, 0, 0, 1, 0, 1, 0, 0, 1, 1, 1, 0, 0, 0, 0, 0, 0)
		' cvFindContours writes the first contour's pointer into this variable through the ByRef
		' argument.
		Dim contour As IntPtr
		' External retrieval returns only the outer boundary, and no approximation keeps all 8 of
		' its pixels.
		Assert.Equal(1, cvFindContours(ring, cvCreateMemStorage(0), contour, 128, CvTypes.CV_RETR_EXTERNAL, CvTypes.CV_CHAIN_APPROX_NONE, 0))
		' In CvSeq, total follows an int flags, an int header_size and four pointers, hence 8 + 4
		' * IntPtr.Size.
		Assert.Equal(8, Marshal.ReadInt32(contour, 8 + 4 * IntPtr.Size)) ' CvSeq.total
		' Two-level retrieval also returns the hole, making 2 contours, and simple approximation
		' drops the straight-run pixels so the first contour keeps only its 4 corners.
		Assert.Equal(2, cvFindContours(ring, cvCreateMemStorage(0), contour, 128, CvTypes.CV_RETR_CCOMP, CvTypes.CV_CHAIN_APPROX_SIMPLE, 0))
		Assert.Equal(4, Marshal.ReadInt32(contour, 8 + 4 * IntPtr.Size))
		' OpenCV throws, and so ends the test run, on a filter other than its own CV_GAUSSIAN_5x5.
		cvPyrDown(image, cvCreateMat(2, 2, CV_8UC1), CvTypes.CvFilter.CV_GAUSSIAN_5x5)
	End Sub

End Class
