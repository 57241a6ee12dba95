Namespace Helpers
''' <summary>Pomůcky ke komprimaci a dekomprimaci</summary>
Public Class CompressHelper

  Public Class ZipFile
    Public Property Data As Byte()
    Public Property FullName As String
    Public Property Name As String
  End Class

  ''' <summary>Zkomprimuje pole bytes a vrací nové pole bytes</summary>
  ''' <param name="data">Pole bytes ke komprimaci</param>
  ''' <param name="offset">Offset pole bytes</param>
  ''' <param name="len">Délka části pole bytes ke komprimaci</param>
  ''' <param name="toOffset">Offset v cílovém poli, od kterého je toNewLen volné k použití</param>
  ''' <param name="newLen">Vrací délku vlastní komprimovaných dat od offset=0</param>
  Public Shared Function Compress(data As Byte(), offset As Integer, len As Integer, toOffset As Integer, ByRef newLen As Integer) As Byte()
    ' The output is a 4-byte uncompressed length at toOffset, followed by the gzip stream. Bytes
    ' before toOffset are left zero for the caller.
    Dim ms As New IO.MemoryStream(32768)
    ms.Position = 4 + toOffset
    ' leaveOpen is True so that ms can still be read after the gzip stream is closed, which is
    ' what flushes the final block.
    Dim gzip As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress, True)

    gzip.Write(data, offset, len)
    gzip.Flush()
    gzip.Close()

    ' GetBuffer returns the whole internal buffer, which can be longer than the data. Use newLen,
    ' not the array length.
    Dim dataNew As Byte() = ms.GetBuffer
    ' newLen includes the 4-byte header. For example, with toOffset 2 and 100 gzip bytes, the
    ' position is 106 and newLen is 104.
    newLen = ms.Position - toOffset


    Dim bt As Byte() = BitConverter.GetBytes(CUInt(len))
    dataNew(toOffset) = bt(0)
    dataNew(toOffset + 1) = bt(1)
    dataNew(toOffset + 2) = bt(2)
    dataNew(toOffset + 3) = bt(3)

    Return dataNew
  End Function

  ''' <summary>Dekomprimuje pole bytes a vrací toto pole</summary>
  ''' <param name="data">Komprimovaná data</param>
  ''' <param name="offset">Offset od kterého jsou data umístěna</param>
  ''' <param name="len">Délka komprimovaných dat od offset</param>
  Public Shared Function Decompress(data As Byte(), offset As Integer, len As Integer) As Byte()
    ' len is the total from offset including the 4-byte header, matching newLen from Compress.
    Dim sizeUncompressed As Integer = CInt(BitConverter.ToUInt32(data, offset))
    Dim ms As New IO.MemoryStream(data, offset + 4, len - 4)

    Dim dataNew As Byte()

    Dim gz As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Decompress, True)
    ' One Read may return fewer bytes than asked, so ReadBytes reads on until the full size or the end.
    dataNew = New IO.BinaryReader(gz).ReadBytes(sizeUncompressed)
    gz.Close()
    ms.Close()
    ms = Nothing

    Return dataNew
  End Function

#Region "Unzip"

  ''' <summary>Načte a vrací soubory z Zip streamu</summary>
  ''' <param name="zipStream">Vstupní zip stream</param>
  ''' <param name="aEx">Chyba</param>
  Public Shared Function UnzipFilesGet(zipStream As IO.Stream, ByRef aEx As AppException) As List(Of ZipFile)
    ' Returns Nothing if the stream is not a readable zip. If an entry fails, it is skipped and
    ' the rest are still read; aEx then holds only the last entry error.
    Dim zipArchive As IO.Compression.ZipArchive
    Try
      zipArchive = New IO.Compression.ZipArchive(zipStream)
    Catch ex As Exception
      aEx = New AppException("Nepodařilo se otevřít ZipStream", ex)
      Return Nothing
    End Try

    Dim cnt As Integer = zipArchive.Entries.Count
    If cnt = 0 Then Return New List(Of ZipFile)

    Dim lst As New List(Of ZipFile)(cnt)
    Dim sourceStream As IO.Stream
    Dim buffer As Byte()
    For Each zipEntry In zipArchive.Entries
      Try
        sourceStream = zipEntry.Open
        ' Using closes the entry stream also when reading it throws; ReadBytes reads on past
        ' short reads until the whole entry is in.
        Using sourceStream
          buffer = New IO.BinaryReader(sourceStream).ReadBytes(zipEntry.Length)
        End Using
        lst.Add(New ZipFile With {
                  .Name = zipEntry.Name,
                  .FullName = zipEntry.FullName,
                  .Data = buffer
                })

      Catch ex As Exception
        aEx = New AppException("Nepodařilo se načíst soubor ze ZipEntry", ex)
      End Try
    Next

    ' Disposing the archive also closes zipStream, because it was not opened with leaveOpen.
    zipArchive.Dispose()

    Return lst
  End Function

#End Region

End Class
End Namespace
