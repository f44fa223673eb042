' Stand-in for the host's document helper: compressed BinaryFormatter data and opening stored documents.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL.Documents
    Public Class DocumentHelper
        ''' <summary>The temp file the last OpenDocument wrote and handed to the system.</summary>
        Public Shared Property LastOpenedFile As String

        Public Shared Sub SerializeAndCompressData(stream As Stream, data As Object)
            Using gz As New GZipStream(stream, CompressionMode.Compress, True)
                Dim f As New BinaryFormatter With {.AssemblyFormat = Formatters.FormatterAssemblyStyle.Simple}
                f.Serialize(gz, data)
            End Using
        End Sub

        ''' <summary>Throws InvalidDataException when the stream is not GZip data.</summary>
        Public Shared Function DeSerializeAndDeCompressData(formatter As IFormatter, stream As Stream) As Object
            Dim head(1) As Byte
            If stream.Read(head, 0, 2) <> 2 OrElse head(0) <> &H1F OrElse head(1) <> &H8B Then Throw New InvalidDataException("Not GZip data.")
            stream.Seek(-2, SeekOrigin.Current)
            Using gz As New GZipStream(stream, CompressionMode.Decompress, True)
                Return formatter.Deserialize(gz)
            End Using
        End Function

        ''' <summary>Writes the stored document to a temp file and opens it with xdg-open (where
        ''' that is missing, the file is only recorded in LastOpenedFile).</summary>
        Public Shared Sub OpenDocument(docId As Integer, ds As TORTERIODataSource)
            Dim r As DataRow = ds.RunQuery("select name, ext, data from t_doc_document where docid = @id", ds.GetNewParameter("@id", docId)).Rows(0)
            Dim f As String = Path.Combine(Path.GetTempPath(), docId & "_" & r("name") & r("ext"))
            File.WriteAllBytes(f, CType(r("data"), Byte()))
            LastOpenedFile = f
            Try
                Process.Start(New ProcessStartInfo("xdg-open", """" & f & """") With {.UseShellExecute = False})
            Catch ex As Exception
                Trace.WriteLine("OpenDocument: " & f & ": " & ex.Message)
            End Try
        End Sub
    End Class
End Namespace
