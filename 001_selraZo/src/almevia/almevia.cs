/*
 * Routes a query-string request to one of two Extractor routines by the ending of its action
 * value. The chosen routine runs on a pool thread with a ten-minute limit, and the result comes
 * back as a CallResult holding XML bytes and a status string. If time runs out, the worker thread
 * is aborted and a failure payload with an empty NewAction element is returned. If the routine
 * throws, the payload carries the escaped exception text instead. init_pipe decrypts a Base64 AES
 * blob and passes the plain text to the Aspose License as a stream.
 */
using System;
using System.Collections.Specialized;
using Aspose.Slides;
using System.IO;
using System.Security.Cryptography;
using System.Diagnostics;
using System.Web;
using System.Threading;
using NLog;

using sb = selraZo;
using System.Text;
using System.Security;

namespace almevia
{
    public class almevia
    {
        /// <summary>
        /// Width handed unchanged to every extract call made by handle_request.
        /// </summary>
        private float cfg_full_width;

        public almevia(float cfg_full_width)
        {
            this.cfg_full_width = cfg_full_width;
        }

        /// <summary>
        /// Starts the action asynchronously and waits up to timeoutMilliseconds on its wait handle;
        /// only the success path returns the bytes the action produced.
        /// </summary>
        private static CallResult CallWithTimeout(Func<string, string, float, byte[]> action, string path, string thRoot, float cfg_full_width, int timeoutMilliseconds)
        {
            UTF8Encoding encoding = new UTF8Encoding();
            Logger sb_logger = LogManager.GetLogger("almevia");

            Thread threadToKill = null;
            // Records the worker thread so the timeout branch can abort it; the lambda ignores its
            // own parameters and uses the captured path, thRoot and width.
            Func<string, string, float, byte[]> wrappedAction = (wpath, wthRoot, wcfg_full_width) =>
            {
                threadToKill = Thread.CurrentThread;
                return action(path, thRoot, cfg_full_width);
            };

            IAsyncResult result = wrappedAction.BeginInvoke(path, thRoot, cfg_full_width, null, null);
            // WaitOne returns false when the time passes before the action completes.
            if (result.AsyncWaitHandle.WaitOne(timeoutMilliseconds))
            {
                byte[] rb;
                CallResult cR = default(CallResult);

                try
                {
                    // EndInvoke rethrows any exception raised inside the action, which the catch
                    // turns into a failure payload.
                    rb = wrappedAction.EndInvoke(result);
                    cR.Status = "success";

                }
                catch (Exception exception)
                {
                    sb_logger.DebugException("thread seems to have finished", exception);
                    // SecurityElement.Escape replaces XML special characters so the path and
                    // exception text cannot break the surrounding markup.
                    rb = encoding.GetBytes(@"<Action type=""EXTRACT"" path=""" + SecurityElement.Escape(path) + @"""><NewAction type=""PICTURE"" aspose-msg-id=""0""><![CDATA[" + SecurityElement.Escape(exception.ToString()) + @"]]></NewAction></Action>");
                    cR.Status = "failure";
                }

                return new CallResult { Rxml = rb, Status = cR.Status };
            }
            else
            {
                try
                {
                    // Abort raises a ThreadAbortException in the worker so it does not keep
                    // running after the caller has given up.
                    threadToKill.Abort();
                }
                catch (Exception e)
                {
                    sb_logger.DebugException("thread abort or something", e);
                }

                CallResult timedOut = default(CallResult);

                timedOut.Rxml = encoding.GetBytes(@"<Action type=""EXTRACT"" path=""" + SecurityElement.Escape(path) + @"""><NewAction type=""PICTURE"" aspose-msg-id=""0""></NewAction></Action>");
                timedOut.Status = "failure";

                return timedOut;
            }

        }

        public void init_pipe(String lcxml)
        {

            AesManaged aes = new AesManaged();
            aes.Key = Convert.FromBase64String("<AES_KEY_BASE64>");
            aes.IV = Convert.FromBase64String("<AES_IV_BASE64>");

            ICryptoTransform cd = aes.CreateDecryptor(aes.Key, aes.IV);

            MemoryStream cms = new MemoryStream(Convert.FromBase64String(lcxml));
            CryptoStream cs = new CryptoStream(cms, cd, CryptoStreamMode.Read);
            StreamReader sr = new StreamReader(cs);
            // Reads the whole decrypted text at once; the decryptor checks padding when the final
            // block is read.
            String cs2 = sr.ReadToEnd();

            MemoryStream o = new MemoryStream();
            StreamWriter sw = new StreamWriter(o);
            sw.Write(cs2);
            sw.Flush();

            // Rewinds the stream because writing left the position at its end, and SetLicense
            // reads from the current position.
            o.Seek(0, SeekOrigin.Begin);

            License l = new License();
            l.SetLicense(o);
            sw = null;
            o = null;
        }

        public void startStopWatch()
        {
            selraZo.Extractor.startStopWatch();
        }

        public CallResult handle_request(String request)
        {
            Logger sb_logger = LogManager.GetLogger("almevia");

            UTF8Encoding encoding = new UTF8Encoding();

            CallResult retVal;

            NameValueCollection col = HttpUtility.ParseQueryString(request);
            String action = col["action"];
            sb_logger.Debug("attempting to invoke " + action);

            // Matches on the lowercased ending, so "deck.PPTX" goes to extract and "page.html"
            // goes to extractEx; 600000 ms is ten minutes.
            if (action.ToLower().EndsWith("pptx") || action.ToLower().EndsWith("ppt") || action.ToLower().EndsWith("potx"))
            {
                retVal = CallWithTimeout(sb.Extractor.extract, col["path"], col["rel"], cfg_full_width, 600000);
            }

            else if (action.ToLower().EndsWith("txt") || action.ToLower().EndsWith("html") || action.ToLower().EndsWith("js"))
            {
                retVal = CallWithTimeout(sb.Extractor.extractEx, col["path"], col["rel"], cfg_full_width, 600000);
            }

            else
            {
                // Unrecognised endings call nothing, and the action string itself is placed in the
                // path attribute of the failure payload.
                retVal = default(CallResult);
                retVal.Status = "failure";
                retVal.Rxml = encoding.GetBytes(@"<Action type=""EXTRACT"" path=""" + SecurityElement.Escape(action) + @"""><NewAction type=""PICTURE"" aspose-msg-id=""0""></NewAction></Action>");
            }

            return retVal;
        }
    }
}
