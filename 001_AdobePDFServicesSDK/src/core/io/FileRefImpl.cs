/*
 * Represents one input or result file that may come from a local path, an open stream or a URL,
 * and gives the upload and save code one way to read it. The media type and extension are derived
 * from each other at construction, either from the path's extension or from an explicit media
 * type. GetStream picks the source in the order URL, local file, stream, and GetRawBytes caches
 * its full contents. SaveAs works only after IsOperationFile has been set to true, and then moves
 * the local file to a path or copies it into a stream and deletes it.
 */
using Adobe.PDFServicesSDK.core.util;
using Adobe.PDFServicesSDK.exception;
using Adobe.PDFServicesSDK.Logging;
using Adobe.PDFServicesSDK.io;
using System;
using System.IO;


namespace Adobe.PDFServicesSDK.core.io
{
    /// <summary>
    /// Internal implementation of Adobe.PDFServicesSDK.io.FileRef.
    /// </summary>
    public class FileRefImpl : FileRef
    {
        private static readonly ILog Logger = LogProvider.For<FileRefImpl>();
		
        private readonly string localSource;
        private readonly Uri sourceUrl;
        private readonly string mediaType;
        private readonly string extension;
        /// <summary>
        /// Not readonly because GetCopy swaps in a fresh memory stream over the cached bytes.
        /// </summary>
        private Stream inputStream;
        /// <summary>
        /// Filled on first use by GetRawBytes; once set, later reads return this array without
        /// touching the source again.
        /// </summary>
        private byte[] rawBytes;
        /// <summary>
        /// Gate for both SaveAs overloads; it stays false unless set through IsOperationFile, which
        /// has no getter.
        /// </summary>
        private bool isOperationFile = false;
        
        internal string LocalSource => localSource;

        internal Stream InputStream => inputStream;
        
        internal string MediaType=> mediaType;
            
        internal string Extension => extension;
        internal bool IsOperationFile
        { set => isOperationFile = value; }

        internal FileRefImpl(string localSource)
        {
            ObjectUtil.RequireNonNull(localSource, "Source file path must not be null");
            this.localSource = localSource;
            // The extension keeps the path's own casing and is lower-cased only for the media type
            // lookup, so "A.PDF" gives Extension "PDF".
            extension = FilePathUtil.GetExtension(localSource);
            mediaType = MimeTypesMap.GetMimeType(extension.ToLower());
        }

        internal FileRefImpl(string localSource, string mediaType)
        {
            ObjectUtil.RequireNonNull(localSource, "Source file path must not be null");
            ObjectUtil.RequireNonNull(mediaType, "Source file mediaType must not be null");
            this.localSource = localSource;
            // With an explicit media type, the extension is derived from that type rather than
            // from the path.
            extension = MimeTypesMap.GetExtension(mediaType);
            this.mediaType = mediaType;
        }

        internal FileRefImpl(Stream inStream, string mediaType)
        {
            ObjectUtil.RequireNonNull(inStream, "Source inputStream must not be null");
            ObjectUtil.RequireNonNull(mediaType, "Source file mediaType must not be null");
            inputStream = inStream;
            extension = MimeTypesMap.GetExtension(mediaType);
            this.mediaType = mediaType;
        }

        /// <summary>
        /// URL references set neither extension nor media type, so both stay null.
        /// </summary>
        public FileRefImpl(Uri uri)
        {
            ObjectUtil.RequireNonNull(uri, "Source file URL must not be null");
            sourceUrl = uri;
        }

        /// <summary>
        /// A path-based reference checks the file system; otherwise existence means a stream was
        /// supplied, so a URL reference reports false.
        /// </summary>
        internal bool Exists()
        {
            if (!string.IsNullOrEmpty(localSource))
            {
                return File.Exists(localSource);
            }
			
            return inputStream != null;
        }

        internal bool IsLocalSource()
        {
            // True for path-based references, since both stream and URL references are excluded.
            return !IsSourceTypeStream() && GetSourceUrl() == null;
        }

        internal bool IsSourceTypeStream()
        {
            return inputStream != null;
        }

        internal bool IsSourceTypeHtml()
        {
            // Compared case-insensitively, so "ZIP" or "Html" also match.
            return extension.Equals("zip", StringComparison.InvariantCultureIgnoreCase) ||
                    extension.Equals("html", StringComparison.InvariantCultureIgnoreCase);
        }

        internal byte[] GetRawBytes()
        {
            // The first call reads the whole source through GetStream; the bytes are kept so later
            // calls and copies do not need the source again.
            if (rawBytes == null)
            {
                var inputStream = GetStream();
                rawBytes = StreamUtil.ReadFully(inputStream);
            }
			
            return rawBytes;
        }

        internal Stream GetStream()
        {
            if (sourceUrl != null) return Stream.Null;
            // Each call for a local path opens a new file stream, which the caller is left to
            // dispose.
            if (!IsSourceTypeStream()) return File.OpenRead(LocalSource);
            
            return InputStream;
        }
        
        internal FileRefImpl GetCopy()
        {
            // Both copies share the cached byte array but each gets its own MemoryStream, so
            // reading one does not move the other's position.
            var rawBytesOfSource = GetRawBytes();
            Stream destinationInputStream = new MemoryStream(rawBytesOfSource);
            Stream sourceInputStream = new MemoryStream(rawBytesOfSource);
            // Replacing this reference's own stream lets it be read again from the start; it also
            // makes a path-based reference count as stream-based in IsSourceTypeStream.
            inputStream = sourceInputStream;
            return new FileRefImpl(destinationInputStream, mediaType);
        }

        public Uri GetSourceUrl()
        {
            return sourceUrl;
        }
        
        private void MoveFile(string targetDestinationPath)
        {
            try
            {
                Logger.Info($"Moving file at {localSource} to target {targetDestinationPath} ");
                new FileInfo(targetDestinationPath).Directory.Create(); 
                File.Move(localSource, targetDestinationPath);
            }
            catch (ArgumentException) { throw; }
            catch (IOException) { throw; }
            catch (UnauthorizedAccessException) { throw; }
            catch (Exception) { throw; }
        }

        private void MoveFile(Stream outputStream)
        {
            try
            {
                // The using block closes the file before the delete below, so the file is no
                // longer open when it is removed.
                using (FileStream inputFileStream = File.OpenRead(localSource))
                {
                    //Move data to outputStream
                    Logger.Info($"Writing file at {localSource} to output stream");
                    inputFileStream.CopyTo(outputStream); 
                }

                if (File.Exists(localSource))
                {
                    //Delete Original File
                    File.Delete(localSource);
                }
            }
            catch (ArgumentException) { throw; }
            catch (IOException) { throw; }
            catch (UnauthorizedAccessException) { throw; }
            catch (Exception) { throw; }
        }

        public override void SaveAs(string targetDestinationPath)
        {
            // Only references marked as operation results may be saved; anything else is logged
            // and rejected with InvalidOperationException.
            if (isOperationFile)
            {
                MoveFile(targetDestinationPath);
                return;
            }
            
            Logger.Error("Invalid use of saveAs(). Method invoked on FileRef instance which does not point to an operation result");
            throw new InvalidOperationException("Method saveAs only allowed on operation results");
        }

        public override void SaveAs(System.IO.Stream outputStream)
        {
            if (isOperationFile)
            {
                MoveFile(outputStream);
                return;
            }
            
            Logger.Error("Invalid use of saveAs(). Method invoked on FileRef instance which does not point to an operation result");
            throw new InvalidOperationException("Method saveAs only allowed on operation results");
        }

        public override string ToString()
        {
            String logRmk = "[FileRef source is not provided or null]";
            // Stream sources are reported first, since after GetCopy a reference can hold both a
            // path and a stream.
            if (IsSourceTypeStream())
            {
                logRmk = $"Stream source format: {extension}";
            }
            else if (!string.IsNullOrEmpty(LocalSource))
            {
                logRmk = $"Local File source:{localSource}";
            }
			
            return logRmk;       
        }
    }
}
