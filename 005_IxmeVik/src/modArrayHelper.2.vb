Module modArrayHelper
    Public Function RemoveAt(Of T)(arr As T(), index As Integer) As T()
        Dim uBound = arr.GetUpperBound(0)
        Dim lBound = arr.GetLowerBound(0)
        ' For a 5-element zero-based array, upper bound 4 gives length 4, so the result holds 4
        ' elements.
        Dim length = uBound - lBound

        ' An empty array has upper bound -1, so every index throws.
        If index < lBound OrElse index > uBound Then
            Throw New ArgumentOutOfRangeException(String.Format("Index must be from {0} to {1}.", lBound, uBound))
        Else
            'create an array 1 element less than the input array 
            Dim outArr(length - 1) As T
            'copy the first part of the input array
            Array.Copy(arr, 0, outArr, 0, index)
            'then copy the second part of the input array
            Array.Copy(arr, index + 1, outArr, index, uBound - index)

            Return outArr
        End If
    End Function
    
End Module
