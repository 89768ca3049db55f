' A caller of OpenCV's C API: hands cvCalcEMD2 a distance callback and prints what OpenCV asks of it.
Module Program

	Declare Function cvCreateMat Lib "libopencv_core.so.406" (rows As Integer, cols As Integer, type As Integer) As IntPtr
	Declare Sub cvSetReal2D Lib "libopencv_core.so.406" (arr As IntPtr, idx0 As Integer, idx1 As Integer, value As Double)
	Declare Function cvCalcEMD2 Lib "libopencv_imgproc.so.406" (signature1 As IntPtr, signature2 As IntPtr, distanceType As Integer, distanceFunc As CvTypes.CvDistanceFunction, costMatrix As IntPtr, flow As IntPtr, lowerBound As IntPtr, userdata As IntPtr) As Single

	' A signature: a CV_32FC1 matrix of one row a point, its weight then its coordinate.
	Function Signature(ParamArray weightsAndPoints As Single()) As IntPtr
		Dim m = cvCreateMat(weightsAndPoints.Length \ 2, 2, 5)
		For i = 0 To weightsAndPoints.Length - 1
			cvSetReal2D(m, i \ 2, i Mod 2, weightsAndPoints(i))
		Next
		Return m
	End Function

	Function Distance(ByRef a As Single, ByRef b As Single, userparam As IntPtr) As Single
		Console.WriteLine($"callback: {a} and {b}")
		Return Math.Abs(a - b)
	End Function

	Sub Main()
		Dim callback As New CvTypes.CvDistanceFunction(AddressOf Distance)
		Dim emd = cvCalcEMD2(Signature(1, 0, 1, 4), Signature(1, 1, 1, 6), CvTypes.CV_DIST_USER, callback, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
		GC.KeepAlive(callback)
		Console.WriteLine($"distance: {emd}")
	End Sub

End Module
