/*
 * Sends HTTP requests through HttpWebRequest and returns either the status, body and headers or
 * the caught exception, wrapped in a clsHttpRequestResult. The XML overloads turn the document or
 * element into text and forward it to the string overload with the "text/xml" content type. An
 * optional log file, opened by SetLogWriter, receives a start block before each request is sent
 * and a response or exception block after it, and every write goes through one lock. GET and HEAD
 * are sent without a body, while any other method opens the request stream, writing content if
 * given, before reading the response.
 */
using System;
using System.IO;
using System.Net;
using System.Net.NetworkInformation;
using System.Collections.Generic;
using System.Text;
using System.Xml.Linq;

using PWUtil5;

namespace SOLRIREL.UpdateManager.Classes.General
{
	public static class clsHttpHelper
	{
		/// <summary>
		/// Guards both replacing m_LogWriter and writing to it, so a log block is never written
		/// into a writer that is being disposed.
		/// </summary>
		private static object m_LockObject;
		private static System.IO.StreamWriter m_LogWriter = null;

		static clsHttpHelper()
		{
			m_LockObject = new object();
			// Turning this off makes request bodies go out at once instead of first waiting for a
			// 100-Continue reply from the server.
			System.Net.ServicePointManager.Expect100Continue = false;
		}

		public static void SetLogWriter(string filename)
		{
			// Inside the lock the shared field is cleared before the old writer is disposed, so
			// WriteLog calls that get the lock afterwards find no writer. A null or empty filename
			// just turns logging off, and a file that fails to open also leaves logging off, with
			// no error raised. The false argument overwrites any existing file.
			var lwriter = m_LogWriter;
			lock (m_LockObject)
			{
				m_LogWriter = null;

				if (lwriter != null)
				{
					try { lwriter.Dispose(); }
					catch { }
				}

				if (!string.IsNullOrEmpty(filename))
				{
					try { m_LogWriter = new System.IO.StreamWriter(filename, false); }
					catch { }
				}
			}
		}

		public static void WriteLog(string text)
		{
			try
			{
				lock (m_LockObject)
				{
					if (m_LogWriter != null)
					{
						m_LogWriter.Write(text);
						// A newline is added only when the block lacks one, so every block ends on
						// its own line; the flush after each block keeps the file current.
						if (!text.EndsWith("\n"))
							m_LogWriter.Write("\n");
						m_LogWriter.Flush();
					}
				}
			}
			catch { }
		}

		public static clsHttpRequestResult Request(Uri url, string method, XDocument content, NetworkCredential credentials = null, Dictionary<string, object> headers = null)
		{
			return Request(url, method, content.Root, credentials, headers);
		}

		public static clsHttpRequestResult Request(Uri url, string method, XElement content, NetworkCredential credentials = null, Dictionary<string, object> headers = null)
		{
			return Request(url, method, "text/xml", content.ToString(), credentials, headers);
		}

		public static clsHttpRequestResult Request(Uri url, string method = "GET", string contenttype = null, string content = null, NetworkCredential credentials = null, Dictionary<string, object> headers = null)
		{
			clsHttpRequestResult ret = null;
			PWDebug.ShowData(0, "HTTP Request: " + url.ToString() + " METHOD: " + method);
			var pftime = new clsPerformanceTime();
			pftime.SetStart();

			try
			{

				var request = (HttpWebRequest)WebRequest.Create(url);
				// The uppercased method is what the GET/HEAD test below compares against, so "get"
				// behaves like "GET".
				request.Method = method.ToUpper();

				if (headers != null)
				{
					foreach (var header in headers)
					{
						var hval = System.Convert.ToString(header.Value);
						// HttpWebRequest rejects User-Agent through its Headers collection, so
						// that one header is routed to the property. Values go through
						// Convert.ToString, which turns a null into an empty string.
						if ((header.Key != null) && (string.Equals(header.Key, "User-Agent", StringComparison.OrdinalIgnoreCase)))
						{
							request.UserAgent = hval;
						}
						else
						{
							request.Headers[header.Key] = hval;
						}
					}
				}

				if (credentials != null)
				{
					// Basic authentication is built by hand, so the header goes out with the first
					// request instead of after a 401 challenge. For example, user "user" with
					// password "pw" becomes "user:pw" and then "dXNlcjpwdw==".
					var text = credentials.UserName + ":" + credentials.Password;
					text = System.Convert.ToBase64String(System.Text.Encoding.Default.GetBytes(text));
					request.Headers[HttpRequestHeader.Authorization] = "Basic " + text;
				}

				if (contenttype != null)
					request.ContentType = contenttype;


				if (m_LogWriter != null)
				{
					string lstr = "## START     : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz") +
							"\n## URL       : " + url.AbsoluteUri +
							" Method: " + method;
					if (content != null)
						lstr += "## REQUEST : \n" + content;

					WriteLog(lstr);
				}

				// No request stream is opened for these methods, so any content passed in is not
				// sent.
				if ((request.Method == "GET") || (request.Method == "HEAD"))
				{
					try
					{
						using (var response = (HttpWebResponse)request.GetResponse())
						{
							using (var stream = response.GetResponseStream())
							using (var reader = new StreamReader(stream))
							{
								var resp = reader.ReadToEnd();
								PWDebug.ShowData(0, "HTTP Response: " + url.ToString() + " Elapsed: " + pftime.TimeElapstMS.ToString("0") + "ms");

								if (m_LogWriter != null)
								{
									var lstr = "";
									if (request.Method == "HEAD")
									{
										lstr += "## HEAD  :\n";
										if (response.Headers != null)
											lstr += response.Headers.ToString();
										else
											lstr += "NULL";
									}
									else
										lstr += "## RESPONSE  :\n" + resp;
									lstr += "\n## END       : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz");

									WriteLog(lstr);
								}

								ret = new clsHttpRequestResult(response.StatusCode, resp, response.Headers);
							}
						}
					}
					catch (Exception ex)
					{
						PWDebug.ShowData(0, "HTTP Response: " + url.ToString() + " Elapsed: " + pftime.TimeElapstMS.ToString("0") + "ms EXCEPTION: " + ex.Message);

						if (m_LogWriter != null)
						{
							string lstr = "## RESPONSE  :\n" +
									"## Exception: " + ex.Message +
									"\n## END       : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz");

							WriteLog(lstr);
						}

						ret = new clsHttpRequestResult(ex);
					}
				}
				else
				{
					// The request stream is opened even when content is null, which sends an empty
					// body. The writer is disposed before GetResponse runs, and this completes the
					// body the server is waiting for.
					using (var reqstream = request.GetRequestStream())
					{
						// Writing content
						if (content != null)
						{
							using (var writer = new StreamWriter(reqstream))
							{
								writer.Write(content);
							}
						}

						try
						{
							using (var response = (HttpWebResponse)request.GetResponse())
							{
								PWDebug.ShowData(0, "HTTP Response: " + url.ToString() + " Elapsed: " + pftime.TimeElapstMS.ToString("0") + "ms");

								using (var stream = response.GetResponseStream())
								using (var reader = new StreamReader(stream))
								{
									var resp = reader.ReadToEnd();

									if (m_LogWriter != null)
									{
										string lstr = "## RESPONSE  :\n" + resp +
												"\n## END       : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz");

										WriteLog(lstr);
									}

									ret = new clsHttpRequestResult(response.StatusCode, resp, response.Headers);
								}
							}
						}
						catch (Exception ex)
						{
							PWDebug.ShowData(0, "HTTP Response: " + url.ToString() + " Elapsed: " + pftime.TimeElapstMS.ToString("0") + "ms EXCEPTION: " + ex.Message);

							if (m_LogWriter != null)
							{
								string lstr = "## RESPONSE  :\n" +
										"## Exception: " + ex.Message +
										"\n## END       : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz");

								WriteLog(lstr);
							}

							ret = new clsHttpRequestResult(ex);
						}
					}
				}
			}
			catch (Exception ex)
			{
				if (m_LogWriter != null)
				{
					string lstr = "## START     : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz") +
							"\n## URL       : " + url.AbsoluteUri +
							" Method: " + method +
							"\n## RESPONSE  :\n" +
							"## Exception: " + ex.Message +
							"\n## END       : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz");

					WriteLog(lstr);
				}

				PWDebug.ShowData(0, "HTTP Response: " + url.ToString() + " Elapsed: " + pftime.TimeElapstMS.ToString("0") + "ms EXCEPTION: " + ex.Message);
				ret = new clsHttpRequestResult(ex);
			}

			return ret;
		}
	}



	/// <summary>
	/// Holds one of two states: either a status code with its body and headers, or an exception
	/// with the body left empty.
	/// </summary>
	public class clsHttpRequestResult
	{
		public readonly string Response = "";
		public readonly System.Net.WebHeaderCollection HeaderCol = null;
		public readonly Exception Exception = null;
		/// <summary>
		/// Nullable, so that null marks an exception result.
		/// </summary>
		public readonly HttpStatusCode? StatusCode = null;

		internal clsHttpRequestResult(Exception exception)
		{
			Exception = exception;
		}

		internal clsHttpRequestResult(HttpStatusCode statuscode, string response, WebHeaderCollection headercol)
		{
			StatusCode = statuscode;
			Response = response;
			HeaderCol = headercol;
		}
	}

}
