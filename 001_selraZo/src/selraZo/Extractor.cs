/*
 * Reads PowerPoint presentations through Aspose.Slides and returns, for each call, a UTF-8 XML
 * document as a byte array that describes the file and its slides. extract handles the PPT object
 * model and extractEx handles the PPTX one. Both open the file through the CreateFileW import with
 * UNC or long-path rewriting. For each slide they render a large and a small thumbnail under
 * random names in the thumbnail root, gather shape and notes text, and pass the per-slide
 * NameValueCollections to packPPTX. Most problems are caught, logged through NLog and appended to
 * a status string that becomes an attribute of the XML root, and both loops poll the shared
 * globs.stopExtracting flag before each slide. generateSmartArt reads diagram text directly from
 * the package parts, and drawSmartArt paints that text as boxes onto a bitmap.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Collections.Specialized;
using System.Threading;
using System.IO;
using System.Text;
using System.Xml;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices;
using Microsoft.Win32.SafeHandles;
using System.IO.Packaging;
using System.Xml.XPath;
using System.Text.RegularExpressions;
using selraZo.Properties;

using Aspose.Slides;
using NLog;

namespace selraZo
{
    /// <summary>
    /// Has only static members and nested types, so it keeps no per-instance state; the only state
    /// it shares with other code is globs.stopExtracting and the files it writes under the
    /// thumbnail root.
    /// </summary>
    public class Extractor
    {

        /// <summary>
        /// The classic Win32 path length, used as the character count of the inline cFileName
        /// buffer in WIN32_FIND_DATA.
        /// </summary>
        internal const int MAX_PATH = 260;

        /// <summary>
        /// The values match the dwCreationDisposition codes of CreateFile. extract and extractEx
        /// pass OpenExisting, so the call fails on a nonexistent file and never creates one.
        /// </summary>
        public enum ECreationDisposition : uint
        {
            New = 1,
            CreateAlways = 2,
            OpenExisting = 3,
            OpenAlways = 4,
            TruncateExisting = 5
        }



        /// <summary>
        /// SetLastError lets the caller read the error code with Marshal.GetLastWin32Error right
        /// after the call. The returned SafeFileHandle releases the native handle when it is
        /// disposed or when the FileStream wrapping it is closed.
        /// </summary>
        [DllImport("kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern SafeFileHandle CreateFileW(
            string lpFileName,
             EFileAccess dwDesiredAccess,
             EFileShare dwShareMode,
             IntPtr lpSecurityAttributes,
             ECreationDisposition dwCreationDisposition,
             EFileAttributes dwFlagsAndAttributes,
             IntPtr hTemplateFile);

        /// <summary>
        /// Holds the two 32-bit halves of a 64-bit file time, low part first, in the Win32 layout.
        /// </summary>
        internal struct FILETIME
        {
            internal uint dwLowDateTime;
            internal uint dwHighDateTime;
        }

        /// <summary>
        /// A sequential Unicode layout that mirrors the Win32 find-data record; both names are
        /// marshalled as fixed inline character buffers of MAX_PATH and 14 characters, not as
        /// pointers.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct WIN32_FIND_DATA
        {
            internal FileAttributes dwFileAttributes;
            internal FILETIME ftCreationTime;
            internal FILETIME ftLastAccessTime;
            internal FILETIME ftLastWriteTime;
            internal int nFileSizeHigh;
            internal int nFileSizeLow;
            internal int dwReserved0;
            internal int dwReserved1;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = MAX_PATH)]
            internal string cFileName;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 14)]
            internal string cAlternate;
        }
        /// <summary>
        /// -1 is the Win32 failure value for CreateFile-style calls; SafeFileHandle.IsInvalid,
        /// which extract tests, also treats it as invalid.
        /// </summary>
        internal static IntPtr INVALID_HANDLE_VALUE = new IntPtr(-1);
        /// <summary>
        /// The same bit value as EFileAttributes.Directory, held as a plain int.
        /// </summary>
        internal static int FILE_ATTRIBUTE_DIRECTORY = 0x00000010;

        /// <summary>
        /// The sequential layout of the Win32 security attributes record. CreateFileW here takes an
        /// IntPtr for it, and extract passes IntPtr.Zero, which gives default security and a handle
        /// that child processes do not inherit.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct SECURITY_ATTRIBUTES
        {
            public int nLength;
            public IntPtr lpSecurityDescriptor;
            public int bInheritHandle;
        }

        /// <summary>
        /// Only the four generic rights, in the top four bits of the access mask; extract asks for
        /// GenericRead alone.
        /// </summary>
        [Flags]
        public enum EFileAccess : uint
        {
            //
            // Generic Section
            //

            GenericRead = 0x80000000,
            GenericWrite = 0x40000000,
            GenericExecute = 0x20000000,
            GenericAll = 0x10000000
        }

        /// <summary>
        /// Share flags decide what other openers may do while this handle is open. extract combines
        /// Read, Write and Delete, so other processes can still read, write or delete the source
        /// file during extraction.
        /// </summary>
        [Flags]
        public enum EFileShare : uint
        {
            None = 0x00000000,
            /// <summary>
            /// Enables subsequent open operations on an object to request read access. 
            /// Otherwise, other processes cannot open the object if they request read access. 
            /// If this flag is not specified, but the object has been opened for read access, the function fails.
            /// </summary>
            Read = 0x00000001,
            /// <summary>
            /// Enables subsequent open operations on an object to request write access. 
            /// Otherwise, other processes cannot open the object if they request write access. 
            /// If this flag is not specified, but the object has been opened for write access, the function fails.
            /// </summary>
            Write = 0x00000002,
            /// <summary>
            /// Enables subsequent open operations on an object to request delete access. 
            /// Otherwise, other processes cannot open the object if they request delete access.
            /// If this flag is not specified, but the object has been opened for delete access, the function fails.
            /// </summary>
            Delete = 0x00000004
        }

        /// <summary>
        /// The low values are attribute bits and the high ones, from 0x00080000 up, are open flags;
        /// both kinds share the single dwFlagsAndAttributes argument. extract passes 0, so it
        /// requests no attribute and no flag.
        /// </summary>
        [Flags]
        public enum EFileAttributes : uint
        {
            Readonly = 0x00000001,
            Hidden = 0x00000002,
            System = 0x00000004,
            Directory = 0x00000010,
            Archive = 0x00000020,
            Device = 0x00000040,
            Normal = 0x00000080,
            Temporary = 0x00000100,
            SparseFile = 0x00000200,
            ReparsePoint = 0x00000400,
            Compressed = 0x00000800,
            Offline = 0x00001000,
            NotContentIndexed = 0x00002000,
            Encrypted = 0x00004000,
            Write_Through = 0x80000000,
            Overlapped = 0x40000000,
            NoBuffering = 0x20000000,
            RandomAccess = 0x10000000,
            SequentialScan = 0x08000000,
            DeleteOnClose = 0x04000000,
            BackupSemantics = 0x02000000,
            PosixSemantics = 0x01000000,
            OpenReparsePoint = 0x00200000,
            OpenNoRecall = 0x00100000,
            FirstPipeInstance = 0x00080000
        }

        // извлекает текст из фигуры (формат PPT)
        private static ExtractResult extractTextFromShape(Aspose.Slides.Shape shape)
        {
            // The logger is used only when a child of a group throws. Such a child adds neither
            // text nor status, so the group can still report OK.
            Logger logger = LogManager.GetCurrentClassLogger();
            string status = "";
            string text = "";
            // A group is walked recursively. A child that succeeds adds its text plus a space, and
            // one that reports a problem adds its status instead, so a group result can mix its
            // children's text with their problems.
            if (shape is Aspose.Slides.GroupShape)
            {
                Aspose.Slides.GroupShape group = (Aspose.Slides.GroupShape)shape;
                for (int ii = 0; ii < group.Shapes.Count; ii++)
                {
                    try
                    {
                        ExtractResult extrInfo = extractTextFromShape(group.Shapes[ii]);
                        if (extrInfo.Status == globs.MSG_OK)
                            text += extrInfo.Text + " ";
                        else
                            status += extrInfo.Status + " ";
                    }
                    catch (Exception ex)
                    {
                        logger.ErrorException(Resources.Extractor_extractTextFromShape_group_faild, ex);
                    }
                }
            }
            // This runs for every shape, groups included. A placeholder that is a text holder
            // takes precedence, otherwise the shape's own text frame is used, and a shape with
            // neither contributes no paragraph text.
            Aspose.Slides.ParagraphCollection paragraphs = null;
            if (shape.Placeholder != null && shape.IsTextHolder)
            {
                Aspose.Slides.TextHolder textHolder = shape.Placeholder as Aspose.Slides.TextHolder;
                if (textHolder != null)
                {
                    paragraphs = textHolder.Paragraphs;
                }
            }
            if (paragraphs == null && shape.TextFrame != null)
            {
                paragraphs = shape.TextFrame.Paragraphs;
            }
            if (paragraphs != null)
            {
                for (int ii = 0; ii < paragraphs.Count; ii++)
                {
                    text += paragraphs[ii].Text + " ";
                }
            }
            // An empty status here means no child reported a problem, and it is replaced by
            // globs.MSG_OK, so this method never returns an empty status.
            if (status == "")
            {
                status = globs.MSG_OK;
            }
            ExtractResult result = new ExtractResult();
            result.Text = text;
            result.Status = status;
            return result;
        }

        // убирает управляющие символы из строки
        private static string cleanString(string source)
        {
            string result = "";
            // Characters 0 to 31 and the two that XML cannot hold, U+FFFE and U+FFFF, become
            // spaces, then the ends are trimmed; an input of only such characters yields an empty
            // string.
            foreach (char c in source)
            {
                // c is one UTF-16 code unit, so the surrogate halves of characters outside the
                // basic plane fall below 0xFFFE and are kept, which leaves those characters
                // intact.
                int code = c;
                if (code <= 31 || code >= 0xFFFE)
                    result += " ";
                else
                    result += c;
            }
            return result.Trim();
        }

        // генерирует уникальное имя файла эскиза внутри каталога root
        private static string generateThumbName(string root)
        {
            // A new Random is made on each call. The loop rerolls only while a file of that name
            // already exists under root; the check reserves nothing, and the file is created later
            // by the caller's Save.
            Random random = new Random();
            string dirName;
            string fileName;
            string relativeName;
            string fullName;
            do
            {
                // The upper bound of Random.Next is exclusive, so each letter runs from 'A' (65)
                // to 'Y' (89), giving a two-letter subfolder such as QK.
                char first = (char)random.Next(65, 90);
                char second = (char)random.Next(65, 90);
                dirName = first.ToString() + second.ToString();
                // The "D" format is the hyphenated 36-character GUID. The return value is
                // relative, for example QK\ plus the GUID plus EXT_THUMB, and callers combine it
                // with root again before saving.
                fileName = Guid.NewGuid().ToString("D") + globs.EXT_THUMB;
                relativeName = Path.Combine(dirName, fileName);
                fullName = Path.Combine(root, relativeName);
            } while (File.Exists(fullName));
            return relativeName;
        }

        // упаковывает результаты извлечения в XML
        private static byte[] packPPTX(string path, ArrayList results, string status, string author = "", string category = "", string comments = "", string company = "", string keywords = "", string manager = "", string contentStatus = "", string subject = "", string title = "")
        {
            // The XML is written into memory. MemoryStream.ToArray still returns the bytes after
            // the writer has closed the stream.
            MemoryStream stream = new MemoryStream();
            XmlTextWriter writer = new XmlTextWriter(stream, Encoding.UTF8);
            writer.WriteStartDocument();
            // The source path and status are written raw, while every metadata value goes through
            // cleanString. The error paths of extract and extractEx pass only path, results and
            // status, so their metadata attributes come out as empty strings.
            writer.WriteStartElement(globs.XML_ROOT);
            writer.WriteAttributeString(globs.XML_ATTR_PATH, path);
            writer.WriteAttributeString(globs.XML_ATTR_STATUS, status);
            writer.WriteAttributeString(globs.XML_ATTR_AUTHOR, cleanString(author));
            writer.WriteAttributeString(globs.XML_ATTR_CATEGORY, cleanString(category));
            writer.WriteAttributeString(globs.XML_ATTR_COMMENTS, cleanString(comments));
            writer.WriteAttributeString(globs.XML_ATTR_COMPANY, cleanString(company));
            writer.WriteAttributeString(globs.XML_ATTR_KEYWORDS, cleanString(keywords));
            writer.WriteAttributeString(globs.XML_ATTR_MANAGER, cleanString(manager));
            writer.WriteAttributeString(globs.XML_ATTR_CONTENTSTATUS, cleanString(contentStatus));
            writer.WriteAttributeString(globs.XML_ATTR_SUBJECT, cleanString(subject));
            writer.WriteAttributeString(globs.XML_ATTR_TITLE, cleanString(title));
            // Each entry is one slide, in the order the extract loop added it. Slides that failed
            // are absent, so positions can have gaps.
            for (int i = 0; i < results.Count; i++)
            {
                // NameValueCollection.Get joins several values under one key with commas; each key
                // here is added once per slide, so a single value comes back.
                NameValueCollection slideEntry = (NameValueCollection)results[i];
                writer.WriteStartElement(globs.XML_SLIDE);
                writer.WriteStartElement(globs.XML_POSITION);
                writer.WriteString(slideEntry.Get(globs.NV_KEY_POSITION));
                writer.WriteEndElement();
                writer.WriteStartElement(globs.XML_ID);
                writer.WriteString(slideEntry.Get(globs.NV_KEY_ID));
                writer.WriteEndElement();
                writer.WriteStartElement(globs.XML_TEXT);
                // Only text and notes are cleaned. Position, id and thumbnail names are written
                // unchanged, and the writer escapes markup characters itself.
                writer.WriteString(cleanString(slideEntry.Get(globs.NV_KEY_TEXT)));
                writer.WriteEndElement();
                writer.WriteStartElement(globs.XML_NOTES);
                writer.WriteString(cleanString(slideEntry.Get(globs.NV_KEY_NOTESTEXT)));
                writer.WriteEndElement();
                writer.WriteStartElement(globs.XML_THUMB);
                writer.WriteString(slideEntry.Get(Settings.Default.VAL_KEY_ABS));
                writer.WriteEndElement();
                writer.WriteStartElement(globs.XML_THUMB_SMALL);
                writer.WriteString(slideEntry.Get(Settings.Default.VAL_KEY_SMALL));
                writer.WriteEndElement();
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
            writer.WriteEndDocument();
            // Flush before Close pushes any buffered XML into the MemoryStream before it is read.
            writer.Flush();
            writer.Close();
            return stream.ToArray();
        }

        public static void startStopWatch()
        {
            // waitStopEvent runs on its own thread. As a background thread it does not keep the
            // process alive at exit, and each call starts another such thread.
            Thread waitForStop = new Thread(globs.waitStopEvent);
            waitForStop.IsBackground = true;
            waitForStop.Start();
        }

        /**
 * Извлекает текст из указанного файла с помощью библиотеки Aspose.Slides
 * path путь файла к извлекаемым данным
 * thRoot каталог для эскизов
 * full_width ширина большого эскиза
*/
        public static byte[] extract(String path, String thRoot, float full_width)
        {
            // Results and status build up over the slide loop. A failure before the loop ends the
            // call with an XML document that holds only the path and the exception message as
            // status.
            Logger logger = LogManager.GetCurrentClassLogger();
            String status = "";
            ArrayList results = new ArrayList();
            Presentation pres;
            Aspose.Slides.Slide slide;
            FileStream pptFile;
            SafeFileHandle fhandle;
            string longPath;
            try
            {
                // A path starting with WNP_PREFIX has that prefix dropped and is placed under
                // ROOT_UNC; every other path gets LONG_PATH_PREFIX so it may run past
                // MAX_PATH.
                if (path.StartsWith(globs.WNP_PREFIX))
                {
                    longPath = globs.ROOT_UNC + @"\" + path.Substring(globs.WNP_PREFIX.Length);
                }
                else
                {
                    longPath = globs.LONG_PATH_PREFIX + path;
                }
                // OpenExisting fails on a nonexistent file instead of creating it, and the share
                // mask lets other processes keep reading, writing or deleting the file while it is
                // open here.
                fhandle = CreateFileW(longPath, EFileAccess.GenericRead, EFileShare.Read | EFileShare.Write | EFileShare.Delete, IntPtr.Zero, ECreationDisposition.OpenExisting, (EFileAttributes)0, IntPtr.Zero);
                // The error code is read before any other call, so no later API call can overwrite
                // the thread's last error first.
                int win32error = Marshal.GetLastWin32Error();
                if (fhandle.IsInvalid)
                {
                    // The Win32Exception message comes from the error code; for example, code 2
                    // gives the system's file-not-found text, and the catch below turns it into
                    // the status.
                    throw new System.ComponentModel.Win32Exception(win32error);
                }
                // The FileStream takes over the handle, so closing it in the finally also releases
                // the native handle.
                pptFile = new FileStream(fhandle, FileAccess.Read);
                try
                {
                    pres = new Aspose.Slides.Presentation(pptFile);
                }
                finally
                {
                    // The stream is closed right after the presentation is built, or fails to
                    // be, and all slide work below goes through pres only.
                    pptFile.Close();
                }
            }
            catch (Exception ex)
            {
                logger.ErrorException(String.Format(Resources.Extractor_extract_faild_open_ppt_file_, path), ex);
                return packPPTX(path, results, ex.Message);
            }
            // Slides are visited by zero-based i, but GetSlideByPosition takes a 1-based position,
            // so i = 0 reads position 1.
            for (int i = 0; i < pres.Slides.Count; i++)
            {
                // если сработал флаг прерывания парсинга
                if (globs.stopExtracting)
                {
                    // An abort discards every slide collected so far and returns a fixed status.
                    // Thumbnails already saved for earlier slides stay on disk.
                    return packPPTX(path, new ArrayList(), "Aspose.Slides abstract");
                }

                try
                {
                    slide = pres.GetSlideByPosition(i + 1);
                }
                catch (Exception ex)
                {
                    // A slide that cannot be read is logged with its 1-based position, its message
                    // is appended to status, and the loop moves on.
                    logger.ErrorException(String.Format(Resources.Extractor_extract_slide_faild_, i + 1, path), ex);
                    status += " " + ex.Message;
                    continue;
                }

                if (slide != null)
                {
                    NameValueCollection slideEntry;
                    // extractSlide receives the running status and returns it with any new
                    // problems appended. A null entry means this slide failed and is left out of
                    // the XML.
                    status = extractSlide(path, thRoot, full_width, logger, status, i, slide, out slideEntry);
                    if (slideEntry != null)
                        results.Add(slideEntry);
                }
            }

            // An empty string is passed as content status; the other metadata comes from the
            // presentation's document properties.
            return packPPTX(path, results, status, pres.DocumentProperties.Author, pres.DocumentProperties.Category, pres.DocumentProperties.Comments, pres.DocumentProperties.Company, pres.DocumentProperties.Keywords, pres.DocumentProperties.Manager, "", pres.DocumentProperties.Subject, pres.DocumentProperties.Title);

        }

        // ищет кодировщик изображений по MIME-типу
        private static ImageCodecInfo getEncoderInfo(string mimeType)
        {
            // A linear search over the installed GDI+ encoders by exact, case-sensitive MIME
            // string such as "image/png"; it returns null when no encoder matches.
            ImageCodecInfo[] encoders = ImageCodecInfo.GetImageEncoders();
            for (int i = 0; i < encoders.Length; i++)
            {
                if (encoders[i].MimeType == mimeType)
                {
                    return encoders[i];
                }
            }
            return null;
        }

        // вложенный метод для извлечения слайда
        private static string extractSlide(string path, string thRoot, float full_width, NLog.Logger logger, string status, int i, Aspose.Slides.Slide slide, out NameValueCollection slideEntry)
        {
            // The entry is filled step by step and set to null on a thumbnail or shape failure,
            // which tells extract to skip the slide.
            slideEntry = new NameValueCollection();
            System.Drawing.Image thumb_small;
            float r1;
            float r2;
            System.Drawing.Image thumb;


            // The position is the 1-based index from the caller's loop, and the id is the
            // presentation's own slide id.
            slideEntry.Add(globs.NV_KEY_POSITION, (i + 1).ToString());
            slideEntry.Add(globs.NV_KEY_ID, slide.SlideId.ToString());
            // generate random name
            string fileName = generateThumbName(thRoot);
            slideEntry.Add(Settings.Default.VAL_KEY_ABS, fileName);
            // Two separate names are drawn, each in its own random two-letter folder under thRoot.
            // The entry stores the relative names, while saving uses the combined full paths.
            string thName = Path.Combine(thRoot, fileName);
            // generate random name
            string fileName_small = generateThumbName(thRoot);
            slideEntry.Add(Settings.Default.VAL_KEY_SMALL, fileName_small);
            string thName_small = Path.Combine(thRoot, fileName_small);
            // generate filenames
            float fill_height = (full_width * 3) / 4;
            try
            {
                // A scale of 1 gives the slide's natural size, used only to compute the ratios and
                // then disposed. The smaller ratio is applied to both axes so the image fits the
                // box without distortion: a 960 by 540 slide in an 800 by 600 box gives r1 0.833
                // and r2 1.111, so it is rendered at 800 by 450. Slides smaller than the box are
                // scaled up.
                thumb = slide.GetThumbnail(1, 1);
                r1 = full_width / thumb.Width;
                r2 = fill_height / thumb.Height;
                thumb.Dispose();
                if (r1 < r2)
                    thumb = slide.GetThumbnail(r1, r1);
                else
                    thumb = slide.GetThumbnail(r2, r2);

                // After saving, the Archive bit is cleared on the new file and its other
                // attributes are left as they were.
                thumb.Save(thName);
                System.IO.File.SetAttributes(thName, File.GetAttributes(thName) & ~FileAttributes.Archive);
                thumb.Dispose();
                thumb = null;
            }
            catch (Exception ex)
            {
                // A failed large thumbnail drops the slide and skips the small thumbnail and the
                // text. The exception is logged twice, once with the message and once with its
                // full text.
                logger.ErrorException(String.Format(Resources.Extractor_extract_thumbnail_slide_faild_, i + 1, path), ex);
                logger.Error(ex.ToString());
                status += " " + ex.Message;
                slideEntry = null;
                return status;
            }

            try
            {
                // Unlike the large image, the small one is only ever shrunk. It is scaled to fit
                // 200 by 150 when either side exceeds that: 960 by 540 gives r1 0.208 and r2
                // 0.278, so about 200 by 112, while a 180 by 120 slide is saved at natural size.
                thumb_small = slide.GetThumbnail(1, 1);
                if (thumb_small.Width > 200 || thumb_small.Height > 150)
                {

                    r1 = 200f / thumb_small.Width;
                    r2 = 150f / thumb_small.Height;
                    thumb_small.Dispose();
                    if (r1 < r2)
                        thumb_small = slide.GetThumbnail(r1, r1);
                    else
                        thumb_small = slide.GetThumbnail(r2, r2);
                }

                thumb_small.Save(thName_small);
                System.IO.File.SetAttributes(thName_small, File.GetAttributes(thName_small) & ~FileAttributes.Archive);

                thumb_small.Dispose();
                thumb_small = null;
            }
            catch (Exception ex)
            {
                logger.ErrorException(String.Format(Resources.Extractor_extract_thumbnail_small_slide_faild_, i + 1, path), ex);
                logger.Error(ex.ToString());
                status += " " + ex.Message;
                slideEntry = null;
                return status;
            }

            // Each shape's text is joined with a leading space. A shape whose status differs from
            // Settings.Default.MSG_OK appends that status but still contributes its text.
            string text = "";

            for (int ii = 0; ii < slide.Shapes.Count; ii++)
            {
                try
                {
                    ExtractResult extrInfo = extractTextFromShape(slide.Shapes[ii]);
                    text += " " + extrInfo.Text;
                    if (extrInfo.Status != Settings.Default.MSG_OK)
                        status += " " + extrInfo.Status;
                }
                catch (Exception ex)
                {
                    // An exception from one shape drops the whole slide, and unlike the thumbnail
                    // failures its message is not added to status.
                    logger.ErrorException(String.Format(Resources.Extractor_extract_loading_shapes_faild_, ii, i + 1, path), ex);
                    slideEntry = null;
                    return status;
                }
            }

            slideEntry.Add(globs.NV_KEY_TEXT, text);

            // The notes text is taken whole from the notes object, or left empty when the slide
            // has no notes; it does not go through extractTextFromShape.
            if (slide.Notes != null)
            {
                slideEntry.Add(globs.NV_KEY_NOTESTEXT, slide.Notes.Text);
            }
            else
            {
                slideEntry.Add(globs.NV_KEY_NOTESTEXT, "");
            }

            return status;
        }

        // извлекает текст из фигуры (формат PPTX)
        private static ExtractResult extractTextFromShape(Aspose.Slides.Pptx.ShapeEx shape)
        {
            // Only groups, tables and auto shapes yield text; any other shape type returns empty
            // text with an OK status.
            Logger logger = LogManager.GetCurrentClassLogger();
            string status = "";
            string text = "";
            // Group children are handled recursively, as in the PPT overload; a child that throws
            // is logged and otherwise ignored.
            if (shape is Aspose.Slides.Pptx.GroupShapeEx)
            {
                Aspose.Slides.Pptx.GroupShapeEx group = (Aspose.Slides.Pptx.GroupShapeEx)shape;
                for (int ii = 0; ii < group.Shapes.Count; ii++)
                {
                    try
                    {
                        ExtractResult extrInfo = extractTextFromShape(group.Shapes[ii]);
                        if (extrInfo.Status.Equals(globs.MSG_OK))
                            text += extrInfo.Text + " ";
                        else
                            status += extrInfo.Status + " ";
                    }
                    catch (Exception ex)
                    {
                        logger.ErrorException(Resources.Extractor_extractTextFromShapeEx_group_faild, ex);
                    }
                }
            }
            else if (shape is Aspose.Slides.Pptx.TableEx)
            {
                // Cells are read row by row, left to right, each followed by a space. An exception
                // anywhere stops the rest of the table, keeps the text gathered so far and records
                // the message in status.
                try
                {
                    Aspose.Slides.Pptx.TableEx table = (Aspose.Slides.Pptx.TableEx)shape;
                    for (int r = 0; r < table.Rows.Count; r++)
                    {
                        Aspose.Slides.Pptx.RowEx row = table.Rows[r];
                        for (int c = 0; c < row.Count; c++)
                        {
                            Aspose.Slides.Pptx.CellEx cell = row[c];
                            text += cell.TextFrame.Text + " ";
                        }
                    }
                }
                catch (Exception ex)
                {
                    logger.ErrorException(Resources.Extractor_extractTextFromShapeEx_table_faild, ex);
                    status += ex.Message + " ";
                }
            }
            else if (shape is Aspose.Slides.Pptx.AutoShapeEx)
            {
                try
                {
                    if (shape != null)
                    {
                        Aspose.Slides.Pptx.AutoShapeEx autoShape = (Aspose.Slides.Pptx.AutoShapeEx)shape;
                        if (autoShape.TextFrame != null)
                        {
                            // A null text frame or paragraph collection yields no text rather than
                            // an error.
                            Aspose.Slides.Pptx.ParagraphExCollection paragraphs = autoShape.TextFrame.Paragraphs;
                            if (paragraphs != null)
                            {
                                for (int ii = 0; ii < paragraphs.Count; ii++)
                                {
                                    text += paragraphs[ii].Text + " ";
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    logger.ErrorException(Resources.Extractor_extractTextFromShapeEx_autoshape_faild, ex);
                    status += ex.Message + " ";
                }
            }
            // An empty status means nothing failed and becomes globs.MSG_OK. Otherwise the
            // space-separated messages are returned together with whatever text was gathered.
            if (status.Equals(""))
            {
                status = globs.MSG_OK;
            }
            ExtractResult result = new ExtractResult();
            result.Text = text;
            result.Status = status;
            return result;
        }

        // вложенный метод для создания SmartArt
        private static Hashtable generateSmartArt(string pubFile)
        {
            // The table maps a slide number, taken from the part name, to an ArrayList of
            // SmartArtEntry. Names ending in globs.EXT_PPT or EXT_PPS, compared case-sensitively,
            // get an empty table at once without the file being opened.
            Hashtable ht = new Hashtable();
            if (pubFile.EndsWith(globs.EXT_PPT) || pubFile.EndsWith(globs.EXT_PPS))
            {
                return ht;
            }
            ArrayList actEntryCol;
            // Captures the digits of a slide part name; for example, slide12.xml gives 12.
            Regex rx = new Regex(@"slide(\d+)\.xml");
            Logger logger = LogManager.GetCurrentClassLogger();
            Package p = null;
            try
            {
                // The package is opened read-only with read sharing. The finally below closes it
                // on every path, including the early return.
                p = Package.Open(pubFile, FileMode.Open, FileAccess.Read, FileShare.Read);
                PackagePart presentationPart = null;
                
                // Only the first package relationship of the office-document type is followed,
                // resolved from the package root; without one, the table is returned empty.
                foreach (PackageRelationship relationship in p.GetRelationshipsByType(globs.REL_OFFICE_DOC))
                {
                    Uri partUri = PackUriHelper.ResolvePartUri(new Uri("/", UriKind.Relative), relationship.TargetUri);
                    presentationPart = p.GetPart(partUri);
                    break;
                }
                if (presentationPart == null)
                {
                    return ht;
                }
                
                // One name table and one namespace manager serve every XmlDocument below, so the
                // prefixes p, a, r and globs.NS_DGRAM resolve the same way in the presentation,
                // slide and diagram queries.
                NameTable nt = new NameTable();
                XmlNamespaceManager nsManager = new XmlNamespaceManager(nt);
                nsManager.AddNamespace("p", globs.NS_A_P);
                nsManager.AddNamespace("a", globs.NS_A_MAIN);
                nsManager.AddNamespace("r", globs.NS_RELS);
                nsManager.AddNamespace(globs.NS_DGRAM, globs.NS_RELS_DGRAM);
                
                XmlDocument presentationXml = new XmlDocument(nt);
                
                presentationXml.Load(presentationPart.GetStream());
                
                // The slide width and height come from the sldSz element and later divide every
                // offset, which turns positions into fractions of the slide.
                XmlNode sz = presentationXml.SelectSingleNode("//p:sldSz",nsManager);
                float cx = float.Parse(sz.Attributes.GetNamedItem("cx").Value);
                float cy = float.Parse(sz.Attributes.GetNamedItem("cy").Value);
                
                foreach (PackageRelationship relationship in presentationPart.GetRelationshipsByType(globs.REL_SLIDE))
                {

                    // Slide targets are relative to the presentation part, so they are resolved
                    // against its URI.
                    Uri partUri = PackUriHelper.ResolvePartUri(presentationPart.Uri, relationship.TargetUri);
                    PackagePart slidePart = p.GetPart(partUri);
                    String slideUri = slidePart.Uri.OriginalString;

                    // The slide number is taken from the digits the regex finds in the slide part
                    // name, e.g. 3 from /ppt/slides/slide3.xml; a name without a match makes
                    // Int32.Parse throw and ends the whole scan.
                    Match m = rx.Match(slideUri);
                    Group g = m.Groups[1];

                    int slideNo = Int32.Parse(g.Value);
                    
                    XmlDocument slideXml = new XmlDocument(nt);
                    
                    slideXml.Load(slidePart.GetStream());

                    // offsets maps the data-model relationship id of each diagram frame on this
                    // slide to {x, y, width, height} as fractions; with a 9144000 by 6858000
                    // slide, an offset x of 914400 gives 0.1. Hashtable.Add throws on a repeated
                    // id, which ends the whole scan.
                    Hashtable offsets = new Hashtable();
                    foreach (XmlNode diagrGfx in slideXml.SelectNodes(globs.XPATH_DGRM, nsManager))
                    {
                        // Each diagram frame must have xfrm with off and ext children; if one is
                        // absent, the code throws and ends the scan, keeping whatever was already
                        // collected.
                        XmlNode shapeProperties = diagrGfx.SelectSingleNode("p:xfrm", nsManager);
                        XmlNode off = shapeProperties.SelectSingleNode("a:off", nsManager);
                        XmlNode ext = shapeProperties.SelectSingleNode("a:ext", nsManager);
                        XmlNode offX = off.Attributes.GetNamedItem("x");
                        XmlNode offY = off.Attributes.GetNamedItem("y");
                        XmlNode extCx = ext.Attributes.GetNamedItem("cx");
                        XmlNode extCy = ext.Attributes.GetNamedItem("cy");
                        foreach (XmlNode graphic in diagrGfx.SelectNodes(globs.XPATH_GRAPHIC, nsManager))
                        {
                            XmlNode graphicData = graphic.SelectSingleNode(globs.XPATH_GRAPHIC_DATA, nsManager);
                            XmlNode relIds = graphicData.SelectSingleNode(globs.XPATH_REL_IDS, nsManager);
                            // Frames without the relationship-id node are skipped; the id
                            // attribute is looked up in the NS_RELS namespace.
                            if (relIds != null)
                            {
                                String relId = relIds.Attributes.GetNamedItem(globs.ATTR_DM, globs.NS_RELS).Value;
                                float x1 = float.Parse(offX.Value) / cx;
                                float y1 = float.Parse(offY.Value) / cy;
                                float x2 = float.Parse(extCx.Value) / cx;
                                float y2 = float.Parse(extCy.Value) / cy;
                                float[] result = { x1, y1, x2, y2 };
                                offsets.Add(relId, result);
                            }
                        }
                    }
                    // Each diagram data part of the slide is loaded and its text nodes are joined
                    // with spaces. The relationship id links it back to the frame position in
                    // offsets, which gives null when no frame references that id.
                    foreach (PackageRelationship drelationship in slidePart.GetRelationshipsByType(globs.REL_DIAGDATA))
                    {
                        String rid=drelationship.Id;
                        String diagText = "";
                        Uri diagPartUri = PackUriHelper.ResolvePartUri(slidePart.Uri, drelationship.TargetUri);
                        PackagePart diagPart = p.GetPart(diagPartUri);
                        XmlDocument diagramXml = new XmlDocument(nt);
                        diagramXml.Load(diagPart.GetStream());
                        XmlNodeList txtColl=diagramXml.SelectNodes(globs.XPATH_TXT, nsManager);
                        foreach (XmlNode node in txtColl)
                        {
                            diagText = diagText + node.InnerText + " ";
                        }
                        // Diagrams without text add no entry. Entries for one slide accumulate in
                        // a single list under its slide number.
                        if (!diagText.Equals(""))
                        {
                            SmartArtEntry sArt = new SmartArtEntry();
                            sArt.OffExt = (float[])offsets[rid];
                            sArt.sText = diagText;

                            if (ht.ContainsKey(slideNo))
                            {
                                actEntryCol = (ArrayList)ht[slideNo];
                            }
                            else
                            {
                                actEntryCol = new ArrayList();
                            }

                            actEntryCol.Add(sArt);

                            if (ht.ContainsKey(slideNo))
                            {
                                ht[slideNo] = actEntryCol;
                            }
                            else
                            {
                                ht.Add(slideNo, actEntryCol);
                            }
                        }
                    }

                    
                }
                 }
                catch(Exception ex) {
                    // Any exception is logged and stops the scan, but the table keeps the slides
                    // handled before it, so a caller can receive a partial result.
                    logger.ErrorException(Resources.Extractor_generateSmartArt,ex);
                }
                finally
                {
                    if (p != null)
                        p.Close();
                }

    return ht;
    
      
    }
        /// <summary>
        /// Paints each SmartArt entry onto the bitmap as a white box with a black outline and its
        /// text, scaling the stored fractions by the bitmap's own size; thumb_width only sets the
        /// starting font size.
        /// </summary>
        private static void drawSmartArt(System.Drawing.Bitmap bitmap, float thumb_width, System.Collections.ArrayList smartArtCol)
    {

        // Boxes are filled white with a black outline and black text.
        SolidBrush blackBrush = new SolidBrush(Color.Black);
        SolidBrush whiteBrush = new SolidBrush(Color.White);

        Pen blackPen = new Pen(blackBrush);
        blackPen.Width = 1;

        // All drawing goes through one Graphics object, which is disposed together with the
        // brushes and pen after the loop.
        Graphics g = Graphics.FromImage(bitmap);
        g.SmoothingMode = SmoothingMode.AntiAlias;

        foreach (SmartArtEntry sArtEntry in smartArtCol)
        {
            // Fractions become pixels by multiplying with the bitmap size: with 0.1, 0.2, 0.5 and
            // 0.3 on an 800 by 600 bitmap, the box is at 80, 120 with size 401 by 181, and the
            // text rectangle is inset 2 pixels on each side, giving 82, 122 with size 396 by 176.
            System.Drawing.Rectangle shapeBoundsRect = new System.Drawing.Rectangle((int)(sArtEntry.OffExt[0] * bitmap.Width), (int)(sArtEntry.OffExt[1] * bitmap.Height),
                (int)(sArtEntry.OffExt[2] * bitmap.Width)+1, (int)(sArtEntry.OffExt[3] * bitmap.Height)+1);
            System.Drawing.Rectangle textBoundsRect = new System.Drawing.Rectangle((int)(sArtEntry.OffExt[0] * bitmap.Width) + 2, (int)(sArtEntry.OffExt[1] * bitmap.Height) + 2,
                (int)(sArtEntry.OffExt[2] * bitmap.Width) - 4, (int)(sArtEntry.OffExt[3] * bitmap.Height) - 4);
            g.FillRectangle(whiteBrush,shapeBoundsRect);
            g.DrawRectangle(blackPen, shapeBoundsRect);
            // The font starts at 2.4 percent of thumb_width and shrinks by one point until the
            // wrapped text fits the inset height. With a thumb_width of 800 it tries 19.2, 18.2
            // and so on down to 4.2; if none fits, the 4.2 font is used and the text is clipped to
            // the rectangle.
            float fontSize = thumb_width * 0.024f;

            System.Drawing.Font font=null;
            float rectHeight = sArtEntry.OffExt[3] * bitmap.Height-4;
            float rectWidth = sArtEntry.OffExt[2] * bitmap.Width-4;

            // A fixed caption is placed in front of the diagram text, so the two are measured and
            // drawn together.
            String txt = "Полнеоценная графика " + sArtEntry.sText;
            for (; fontSize >= 4; fontSize--)
            {
                if (font != null)
                { font.Dispose(); }
                font = new System.Drawing.Font("Arial", fontSize);
                // MeasureString wraps at the inset width, so only the height decides whether the
                // text fits.
                SizeF textSize = g.MeasureString(txt, font, (int)rectWidth);
                if(textSize.Height<=rectHeight)
                    break;
            }
            g.DrawString(txt, font, blackBrush,textBoundsRect);
            font.Dispose();

        }
        g.Dispose();
        blackBrush.Dispose();
        whiteBrush.Dispose();
        blackPen.Dispose();
    }

     
        /**
        * Извлекает текст из указанного файла с помощью библиотеки Aspose.Slides
        * path путь файла к извлекаемым данным
        * thRoot каталог для эскизов
        * full_width ширина большого эскиза
        */
        public static byte[] extractEx(String path, string thRoot, float full_width)
        {
            // Uses the same opening and status scheme as extract, but a slide that fails at any
            // step is skipped with continue, and its position comes from SlideNumber rather than
            // the loop index.
            Logger logger = LogManager.GetCurrentClassLogger();
            String status = "";
            ArrayList results = new ArrayList();

            Aspose.Slides.Pptx.PresentationEx pres;
            Aspose.Slides.Pptx.SlideEx slide;
            FileStream pptFile;

            // The 4:3 box for the large thumbnail is computed once for all slides.
            float fill_height = (full_width * 3) / 4;

            SafeFileHandle fhandle;
            string longPath;
            try
            {
                // Path rewriting and opening follow the same steps as extract.
                if (path.StartsWith(globs.WNP_PREFIX))
                {
                    longPath = globs.ROOT_UNC + @"\" + path.Substring(globs.WNP_PREFIX.Length);
                }
                else
                {
                    longPath = globs.LONG_PATH_PREFIX + path;
                }
                fhandle = CreateFileW(longPath, EFileAccess.GenericRead, EFileShare.Read | EFileShare.Write | EFileShare.Delete, IntPtr.Zero, ECreationDisposition.OpenExisting, (EFileAttributes)0, IntPtr.Zero);
                int win32error = Marshal.GetLastWin32Error();
                if (fhandle.IsInvalid)
                {
                    throw new System.ComponentModel.Win32Exception(win32error);
                }
                pptFile = new FileStream(fhandle, FileAccess.Read);
                try
                {
                    pres = new Aspose.Slides.Pptx.PresentationEx(pptFile);
                }
                finally
                {
                    pptFile.Close();
                }
            }
            catch (Exception ex)
            {
                logger.ErrorException(String.Format(Resources.Extractor_extractEx_faild_open_x_file_, path), ex);
                return packPPTX(path, results, ex.Message);
            }

            for (int i = 0; i < pres.Slides.Count; i++)
            {
                // если сработал флаг прерывания парсинга
                if (globs.stopExtracting)
                {
                    return packPPTX(path, new ArrayList(), "Aspose.Slides abstract");
                }
                NameValueCollection slideEntry;
                int slideNumber;
                try
                {
                    // Slides are read by zero-based index and the 1-based SlideNumber becomes the
                    // position. A failure here adds the full exception text to status, not just
                    // the message.
                    slide = pres.Slides[i];
                    slideNumber = slide.SlideNumber;
                    slideEntry = new NameValueCollection();

                    slideEntry.Add(globs.NV_KEY_POSITION, slideNumber.ToString());
                    slideEntry.Add(globs.NV_KEY_ID, slide.SlideId.ToString());
                }
                catch (Exception ex)
                {
                    logger.ErrorException(String.Format(Resources.Extractor_extractEx_slide_x_file_, i, path), ex);
                    status += ex.ToString() + " ";
                    continue;
                }
                // generate random name
                string fileName = generateThumbName(thRoot);
                // Both names are drawn before rendering, when they are free. A slide skipped later
                // gets no entry in the XML.
                string thName = Path.Combine(thRoot, fileName);
                //add large thumb
                slideEntry.Add(Settings.Default.VAL_KEY_ABS, fileName);
                // generate random name
                string fileName_small = generateThumbName(thRoot);
                string thName_small = Path.Combine(thRoot, fileName_small);
                //add small thumb
                slideEntry.Add(Settings.Default.VAL_KEY_SMALL, fileName_small);
                // generate filenames

                // thubnail
                System.Drawing.Image thumb = null;
                try
                {
                    // Scaling follows the same fit-inside-4:3 rule as extractSlide: r1 and r2
                    // compare width and height against the box, and the smaller one wins.
                    thumb = slide.GetThumbnail(1f, 1f);

                    float r1 = full_width / thumb.Width;
                    float r2 = fill_height / thumb.Height;
                    thumb.Dispose();
                    if (r1 < r2)
                        thumb = slide.GetThumbnail(r1, r1);
                    else
                        thumb = slide.GetThumbnail(r2, r2);
                }
                catch (Exception ex)
                {
                    logger.ErrorException(String.Format(Resources.Extractor_extractEx_thumbnail_x_file_, slideNumber, path), ex);
                    status += ex.Message + " ";
                    // A failure skips the rest of this slide, including the small thumbnail and
                    // all text.
                    continue;
                }
                if (thumb != null)
                {
                    try
                    {
                        // The finally disposes the image on success and on failure, including when
                        // continue leaves the catch.
                        thumb.Save(thName);
                        System.IO.File.SetAttributes(thName, File.GetAttributes(thName) & ~FileAttributes.Archive);
                    }
                    catch (Exception ex)
                    {
                        logger.ErrorException(String.Format(Resources.Extractor_extractEx_cannot_save_x_file_, slideNumber, path), ex);
                        status += ex.Message + " ";
                        continue;
                    }
                    finally
                    {
                        thumb.Dispose();
                    }
                }

                // small size
                System.Drawing.Image thumb_small = null;
                try
                {
                    // The image is shrunk to fit 200 by 150 only when it is larger, as in
                    // extractSlide.
                    thumb_small = slide.GetThumbnail(1f, 1f);
                    if (thumb_small.Width > 200 || thumb_small.Height > 150)
                    {
                        float r1 = 200f / thumb_small.Width;
                        float r2 = 150f / thumb_small.Height;
                        thumb_small.Dispose();
                        if (r1 < r2)
                            thumb_small = slide.GetThumbnail(r1, r1);
                        else
                            thumb_small = slide.GetThumbnail(r2, r2);
                    }
                }
                catch (Exception ex)
                {
                    logger.ErrorException(String.Format(Resources.Extractor_extractEx_small_thumb_x_file_, slideNumber, path), ex);
                    status += ex.Message + " ";
                    continue;
                }
                if (thumb_small != null)
                {
                    try
                    {
                        thumb_small.Save(thName_small);
                        System.IO.File.SetAttributes(thName_small, File.GetAttributes(thName_small) & ~FileAttributes.Archive);

                    }
                    catch (Exception ex)
                    {
                        logger.ErrorException(String.Format(Resources.Extractor_extractEx_cannot_save_small_thumb_x_file_, slideNumber, path), ex);
                        status += ex.Message + " ";
                        continue;
                    }
                    finally
                    {
                        thumb_small.Dispose();
                    }
                }

                string text = "";

                // Each shape's text plus a space is appended. A problem status is added, while an
                // OK shape sets status to VAL_OK only if status is still empty or VAL_EMPTY, so a
                // status that already holds a message is kept.
                for (int ii = 0; ii < slide.Shapes.Count; ii++)
                {
                    ExtractResult extrInfo = extractTextFromShape(slide.Shapes[ii]);
                    text += extrInfo.Text + " ";
                    if (!extrInfo.Status.Equals(globs.MSG_OK))
                    {
                        status += extrInfo.Status + " ";
                    }
                    else if (status.Equals("") || status.Equals(Settings.Default.VAL_EMPTY))
                    {
                        status = Settings.Default.VAL_OK;
                    }
                }

                slideEntry.Add(globs.NV_KEY_TEXT, text);

                Aspose.Slides.Pptx.NotesSlideEx notes_slide = null;

                try
                {
                    // Reading the notes slide may throw; that is logged and treated as a slide
                    // without notes, not as a failure of the slide.
                    notes_slide = slide.NotesSlide;
                }
                catch (Exception ex)
                {
                    logger.ErrorException(String.Format(Resources.Extractor_extractEx_notes_x_file_, slideNumber, path), ex);
                    notes_slide = null;
                }
                string notesText = "";
                if (notes_slide != null)
                {

                    // Notes text is gathered from the notes slide's shapes with the same extractor
                    // as the slide body, so text in groups, tables and auto shapes is included.
                    for (int ii = 0; ii < notes_slide.Shapes.Count; ii++)
                    {
                        ExtractResult extrInfo = extractTextFromShape(notes_slide.Shapes[ii]);
                        notesText += extrInfo.Text + " ";
                        if (extrInfo.Status != Settings.Default.MSG_OK)
                        {
                            status += extrInfo.Status + " ";
                        }
                        else if (status.Equals("") || status.Equals(Settings.Default.VAL_EMPTY))
                        {
                            // As for the slide's shapes, a successful shape sets VAL_OK only while
                            // no problem has been recorded yet.
                            status = Settings.Default.VAL_OK;
                        }
                    }
                }

                slideEntry.Add(Settings.Default.PPTATTRIB_NOTES, notesText);

                // The entry reaches results only after both thumbnails were saved and the text was
                // gathered.
                results.Add(slideEntry);
            }
            // Unlike extract, this call passes the presentation's own content status to the XML.
            return packPPTX(path, results, status, pres.DocumentProperties.Author, pres.DocumentProperties.Category, pres.DocumentProperties.Comments, pres.DocumentProperties.Company, pres.DocumentProperties.Keywords, pres.DocumentProperties.Manager, pres.DocumentProperties.ContentStatus, pres.DocumentProperties.Subject, pres.DocumentProperties.Title);

        }

    }
}
