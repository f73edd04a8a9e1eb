Friend Module ModuleZip

  ''' <summary>
  ''' zlib reads destLen as the capacity of dest and writes back the number of bytes it produced.
  ''' Integer matches the 32-bit uLong of Windows zlib builds.
  ''' </summary>
  Private Declare Function uncompress Lib "ZLib.dll" (ByVal dest As Byte(), ByRef destLen As Integer, _
                                                  ByVal src As Byte(), ByVal srcLen As Integer) As Integer



  Private Const m_def_CompressedSize = 0
  Private Const m_def_OriginalSize = 0
  'various
  Dim m_CompressedSize As Integer
  Dim m_OriginalSize As Integer
  'ZLib/GZip error codes
  Const Z_OK As Integer = 0
  Const Z_STREAM_END As Integer = 1
  Const Z_NEED_DICT As Integer = 2
  Const Z_ERRNO As Integer = (-1)
  Const Z_STREAM_ERROR As Integer = (-2)
  Const Z_DATA_ERROR As Integer = (-3)
  Const Z_MEM_ERROR As Integer = (-4)
  Const Z_BUF_ERROR As Integer = (-5)
  Const Z_VERSION_ERROR As Integer = (-6)


  Friend Property CompressedSize() As Integer

    Get
      'get the current compressed size
      CompressedSize = m_CompressedSize

    End Get
    Set(ByVal NewValue As Integer)
      'set the compressed size
      m_CompressedSize = NewValue
    End Set
  End Property

  Friend Property OriginalSize() As Integer

    Get
      'get the original file size
      OriginalSize = m_OriginalSize

    End Get
    Set(ByVal NewValue As Integer)
      'set the original file size
      m_OriginalSize = NewValue
    End Set
  End Property

  ''' <summary>
  ''' Returns True when any exception was raised, and False otherwise.
  ''' </summary>
  Friend Function Decompress(ByRef compressedStream() As Byte) As Boolean

    Dim rVal As Boolean = False

    Try
      ' zlib keeps no original size: start from the compressed length and double it while the output does not fit.
      Dim oSize As Integer = compressedStream.Length
      Dim nRet As Integer = DecompressData(compressedStream, oSize)

      Do While nRet = Z_BUF_ERROR
        oSize = oSize * 2
        nRet = DecompressData(compressedStream, oSize)
      Loop
      If nRet <> Z_OK Then Throw New ZLibDecompressException()

    Catch ex As IO.FileNotFoundException
      rVal = True

    Catch ex As Exception
      rVal = True
    End Try

    Return rVal
  End Function


  Friend Sub DeCompressBytes(ByRef data() As Byte, ByVal origSize As Integer, _
                       Optional ByRef tempBuffer() As Byte = Nothing)

    'decompresses an array of bytes at a time
    'origSize is a known size before decompress, returned updated with the actual size

    Dim rVal As Integer
    Dim bufferSize As Integer
    Dim isExtBuffer As Boolean

    'a compressed stream may be slightly larger than the original file size
    'resize the buffer to 101% of original file size + 12 bytes
    bufferSize = origSize + origSize * 0.01 + 12

    'handle user-supplied buffer
    If tempBuffer Is Nothing Then
      ' ReDim discards the caller's buffer contents. This flag only decides which array receives
      ' the result.
      isExtBuffer = False
    Else
      isExtBuffer = True
    End If

    ' ReDim(n) makes n + 1 elements, but only origSize is passed as capacity, so output longer
    ' than origSize fails.
    ReDim tempBuffer(bufferSize)

    'decompress buffer into the dest array
    rVal = uncompress(tempBuffer, origSize, data, UBound(data) + 1)


    ' Any status other than Z_OK, including Z_BUF_ERROR, throws. By then tempBuffer has already
    ' been reallocated.
    If rVal = Z_OK Then

      'shrink temp buffer if too big
      If isExtBuffer Then
        ' origSize now holds the real length. A length of zero yields an empty array.
        ReDim Preserve tempBuffer(origSize - 1)
      Else
        ReDim data(origSize - 1)
        System.Array.Copy(tempBuffer, data, origSize)
        tempBuffer = Nothing
      End If


    Else
      'throw an error here
      Throw New ZLibDecompressException()


    End If

  End Sub

  ' @param TheData     data to decompress
  ' @param OrigSize    the expected size of the decompressed data in bytes
  ' @return            the status of the uncompress method
  Friend Function DecompressData(ByRef TheData() As Byte, ByRef OrigSize As Integer) As Integer
    'decompresses an array of bytes at a time
    'OrigSize is a known size before decompress
    Dim bufferSize As Integer
    'a compressed stream may be slightly larger then the original file size
    'resize the buffer to 101% of original file size + 12 bytes
    bufferSize = OrigSize
    ' With OrigSize 1000, this gives 1000 + 10 + 12 = 1022, rounded from Double to Integer.
    bufferSize = bufferSize + bufferSize * 0.01 + 12
    Dim tmpBuffer(bufferSize) As Byte
    'decompress buffer into the dest array
    Dim rVal As Integer = uncompress(tmpBuffer, bufferSize, TheData, UBound(TheData) + 1)

    ' The copy runs only when the status is Z_OK, so callers must check the returned value.
    If rVal = Z_OK Then
      ' resize the original array and copy back the bytes
      ReDim Preserve TheData(bufferSize - 1)
      System.Array.Copy(tmpBuffer, TheData, bufferSize)
    End If

    If rVal = Z_OK Then
      CompressedSize = 0
      OriginalSize = 0
    End If
    DecompressData = rVal

  End Function

  <Serializable()> _
Public Class ZLibDecompressException
    Inherits Exception

    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub

    ''' <summary>
    ''' Lets the exception be deserialized, as the Serializable pattern requires.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
        ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

  End Class

End Module
