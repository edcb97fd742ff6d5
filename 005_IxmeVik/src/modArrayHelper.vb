Module modArrayHelper

    ''' <summary>
    ''' Removes the element at the specified index of a zero-based array.
    ''' </summary>
    ''' <typeparam name="T">The type of element to remove.</typeparam>
    ''' <param name="arr">The zero-based array to remove the element from.</param>
    ''' <param name="index">The element index to remove.</param>
    ''' <returns>A new array with the element at the specified index removed.</returns>
    Public Function RemoveAt(Of T)(ByVal arr As T(), ByVal index As Integer) As T()
        Dim upperBound = arr.GetUpperBound(0)
        Dim lowerBound = arr.GetLowerBound(0)
        Dim arrLen = upperBound - lowerBound

        ' An empty array gives upperBound -1, so every index throws here.
        If index < lowerBound OrElse index > upperBound Then
            Throw New ArgumentOutOfRangeException( _
                String.Format("Index must be from {0} to {1}.", lowerBound, upperBound))
        End If

        ' Create an array 1 element less than the input array.
        Dim outArr(arrLen - 1) As T
        ' Copy the first part of the input array.
        Array.Copy(arr, 0, outArr, 0, index)
        ' Then copy the second part of the input array.
        Array.Copy(arr, index + 1, outArr, index, upperBound - index)

        Return outArr
    End Function

End Module
