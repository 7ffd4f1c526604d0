/*
 * Sends GET or POST requests through its HttpConnection base and turns XML error bodies into
 * exceptions. Each request reapplies the stored name/value parameters, splits the URL into path
 * and query pairs, sets Content-Length from the body, sends, and only then inspects the response.
 * A send failure is held back until that inspection is done. Error codes and messages are read
 * from the parsed XML at paths set by the ErrorCodePath and ErrorMessagePath settings, falling
 * back to /Error/Code and /Error/Message, and base events go to the owner when it implements
 * ibz10ci.
 */
using System;
using nsoftware.core.j2cs;

namespace nsoftware.core
{
	internal class RestClient : ibz10be
	{
		private ibz10hq errorCodePath = new ibz10hq();

		private ibz10hq errorMessagePath = new ibz10hq();

		private nsoftware.core.j2cs.ibz10i parameters = new nsoftware.core.j2cs.ibz10i();

		/// <summary>
		/// Stays null when the owner is not an ibz10ci; every event override below then does
		/// nothing.
		/// </summary>
		private ibz10ci listener = null;

		public RestClient(object owner, object context)
			: base(owner, context)
		{
			if (owner is ibz10ci)
			{
				listener = (ibz10ci)owner;
			}
			((ibz10e9)this).a7 = true;
			// b2 may throw ibz10eg; that exception is swallowed so construction still completes.
			try
			{
				b2();
			}
			catch (ibz10eg)
			{
			}
		}

		/// <summary>
		/// Parameters added through AddParameter stay across requests until this reset clears them.
		/// </summary>
		public override void b2()
		{
			ad = 0;
			parameters.Clear();
			base.b2();
		}

		public nsoftware.core.j2cs.ibz10i GetParameters()
		{
			return parameters;
		}

		public override void ag(string url)
		{
			au();
			ApplyParameters();
			ibz10hq body = new ibz10hq();
			body.b(bc());
			((HttpConnection)this).al("GET");
			ibz10hq requestUrl = new ibz10hq();
			requestUrl.h(url);
			ParseUrl(requestUrl);
			ai();
			am();
			if (ak() == 1)
			{
				ar();
			}
			ibz10hq contentLength = new ibz10hq();
			contentLength.e(body.g());
			f("Content-Length", contentLength.b());
			adc.h(requestUrl.b());
			at();
			n(w);
			ab(w.b());
			// The send error is kept rather than thrown at once, so the response body still gets
			// checked; an ibz10eg thrown by CheckErrorResponse then takes its place.
			ibz10eg error = null;
			try
			{
				((HttpConnection)this).e(1);
			}
			catch (ibz10eg ex)
			{
				error = ex;
			}
			ibz10hq contentType = new ibz10hq();
			contentType.h(bq());
			// A body counts as XML when the content type contains "xml" or the text from ibz10cn.b
			// starts with "<?xml"; any other body goes to the listener through al.
			bool startsWithXml = ibz10cn.b(bb()).StartsWith("<?xml");
			if (contentType.e("xml") >= 0 || startsWithXml)
			{
				CheckErrorResponse();
			}
			else
			{
				al(bb());
			}
			// Rethrown only after the response was handled, and only when CheckErrorResponse did
			// not throw first.
			if (error != null)
			{
				throw error;
			}
		}

		/// <summary>
		/// Follows the same flow as ag but can send a body and uses e(2). It always returns 0, and
		/// failures surface as ibz10eg.
		/// </summary>
		public int SendRequest(string url)
		{
			int result = 0;
			au();
			ApplyParameters();
			ibz10hq requestUrl = new ibz10hq();
			requestUrl.h(url);
			ParseUrl(requestUrl);
			ibz10hq body = new ibz10hq();
			body.b(bc());
			// An empty body is not passed to b.
			if (body.g() > 0)
			{
				b(body.e());
			}
			ai();
			am();
			if (ak() == 1)
			{
				ar();
				// When ak returns 1 and no content type is set yet, application/atom+xml is used
				// as the default.
				if (adf.g() == 0)
				{
					adf.h("application/atom+xml");
				}
			}
			ibz10hq contentLength = new ibz10hq();
			contentLength.e(body.g());
			f("Content-Length", contentLength.b());
			adc.h(requestUrl.b());
			at();
			n(w);
			ab(w.b());
			// The method becomes POST only when i(b9(), "") returns 0; otherwise the method set
			// earlier stays.
			if (i(b9(), "") == 0)
			{
				((HttpConnection)this).al("POST");
			}
			ibz10eg error = null;
			try
			{
				((HttpConnection)this).e(2);
			}
			catch (ibz10eg ex)
			{
				error = ex;
			}
			string contentType = bq();
			if (contentType.IndexOf("xml") >= 0 || ibz10cn.b(bb()).StartsWith("<?xml"))
			{
				CheckErrorResponse();
			}
			else
			{
				al(bb());
			}
			if (error != null)
			{
				throw error;
			}
			return result;
		}

		/// <summary>
		/// Always returns 0. Each stored pair goes to g in list order, the same call ParseUrl uses
		/// for query pairs.
		/// </summary>
		private int ApplyParameters()
		{
			for (int index = 0; index < parameters.a(); index++)
			{
				NameValuePair parameter = (NameValuePair)parameters.d(index);
				g(parameter.GetName(), parameter.GetValue());
			}
			return 0;
		}

		public int AddParameter(string name, string value)
		{
			NameValuePair parameter = new NameValuePair();
			parameter.SetName(name);
			parameter.SetValue(value);
			parameters.Add(parameter);
			return 0;
		}

		/// <summary>
		/// Query pairs from the URL are added after the stored parameters, since ApplyParameters
		/// runs first in both request methods.
		/// </summary>
		private int ParseUrl(ibz10hq url)
		{
			int result = 0;
			ibz10hq query = new ibz10hq();
			query.h(url.b());
			int queryStart = url.e("?");
			// Without a '?', query keeps what it was filled with from url, and url is not cut.
			if (queryStart > -1)
			{
				query.d(queryStart + 1);
				url.a(queryStart);
			}
			v.h(url.b());
			// The search for the path '/' starts two characters after "//"; if none follows, v is
			// set to "/".
			int pathStart = url.e("//");
			pathStart = url.c("/", pathStart + 2);
			if (pathStart > -1)
			{
				v.d(pathStart);
				url.a(pathStart);
			}
			else
			{
				v.h("/");
			}
			ibz10as tokenizer = new ibz10as();
			tokenizer.a(query.b(), "&");
			while (tokenizer.e())
			{
				ibz10hq name = new ibz10hq();
				ibz10hq value = new ibz10hq();
				name.h(tokenizer.c());
				int separator = name.b('=');
				if (separator > -1)
				{
					value.h(name.b());
					name.a(0, separator);
					name.f();
					name.h();
					value.b(separator + 1);
					value.f();
					value.h();
				}
				// A pair is skipped, not sent, when a0 gives 0 for its name or its value.
				if (a0(name.b()) == 0 || a0(value.b()) == 0)
				{
					continue;
				}
				g(name.b(), value.b());
			}
			return result;
		}

		/// <summary>
		/// Returns 0 when no error is found or the body is empty; otherwise it throws ibz10eg with
		/// code 601 and the text read from the code and message paths.
		/// </summary>
		private int CheckErrorResponse()
		{
			((ParsingHttpClient)this).c = true;
			string response = ibz10cn.c(bb());
			if (a0(response) == 0)
			{
				return 0;
			}
			qw.ag();
			qw.s(response);
			ibz10hq message = new ibz10hq();
			// The configured paths are tried first. The fixed /Error/Code and /Error/Message paths
			// are read only when those yield nothing, since a non-empty message throws before that
			// point.
			if (errorCodePath.g() > 0 && qw.h(errorCodePath.b()))
			{
				qw.o(errorCodePath.b());
				message.h(qw.y());
				message.c(':');
			}
			if (errorMessagePath.g() > 0 && qw.h(errorMessagePath.b()))
			{
				qw.o(errorMessagePath.b());
				message.i(qw.y());
			}
			if (message.g() > 0)
			{
				throw new ibz10eg(601, message.b());
			}
			if (qw.h("/Error/Code"))
			{
				qw.o("/Error/Code");
				message.h(qw.y());
				message.c(':');
			}
			if (qw.h("/Error/Message"))
			{
				qw.o("/Error/Message");
				message.i(qw.y());
			}
			if (message.g() > 0)
			{
				throw new ibz10eg(601, message.b());
			}
			return 0;
		}

		/// <summary>
		/// For ErrorCodePath or ErrorMessagePath, returns the stored path when setting.c() is true
		/// and stores setting.g() otherwise; any other name goes to the base.
		/// </summary>
		protected internal override string c5(ibz10c5 setting)
		{
			if (setting.a("ErrorCodePath"))
			{
				if (setting.c())
				{
					return errorCodePath.b();
				}
				errorCodePath.h(setting.g());
				return ibz10a3.hk;
			}
			if (setting.a("ErrorMessagePath"))
			{
				if (setting.c())
				{
					return errorMessagePath.b();
				}
				errorMessagePath.h(setting.g());
				return ibz10a3.hk;
			}
			return base.c5(setting);
		}

		/// <summary>
		/// This override and the ones below forward to the listener only when one exists; an event
		/// with no listener is dropped, not queued.
		/// </summary>
		public override void b3(int code, string description)
		{
			if (listener != null)
			{
				listener.a(code, description);
			}
		}

		public override void a4(string text, int code, string description, string extra)
		{
			if (listener != null)
			{
				listener.a(text, code, description);
			}
		}

		public override void aj(string text, bool[] flags)
		{
			if (listener != null)
			{
				listener.a(text, flags);
			}
		}

		public override void b4(int code, string description)
		{
			if (listener != null)
			{
				listener.b(code, description);
			}
		}

		/// <summary>
		/// Also skipped whenever hp is set.
		/// </summary>
		public override void b6(string first, string second)
		{
			if (listener != null && hp == null)
			{
				listener.a(first, second);
			}
		}

		public override void c1(int code, string description)
		{
			if (listener != null)
			{
				listener.c(code, description);
			}
		}

		public override void b9(string text, int code, string description)
		{
			if (listener != null)
			{
				listener.b(text, code, description);
			}
		}

		public override void al(byte[] data)
		{
			if (listener != null)
			{
				listener.a(data);
			}
		}

		public override void am(string text)
		{
			if (listener != null)
			{
				listener.a(text);
			}
		}

		public override void an(string first, string second, string third, bool flag)
		{
			if (listener != null)
			{
				listener.a(first, second, third, flag);
			}
		}

		/// <summary>
		/// A single-text event is passed through the four-argument listener call, with empty
		/// strings and false around the text.
		/// </summary>
		public override void ao(string text)
		{
			if (listener != null)
			{
				listener.a("", text, "", false);
			}
		}

		public override void ap(string text)
		{
			if (listener != null)
			{
				listener.b(text);
			}
		}

		public override void aq(string text, string[] values)
		{
			if (listener != null)
			{
				listener.a(text, values);
			}
		}

		public override void ar(string text)
		{
			if (listener != null)
			{
				listener.c(text);
			}
		}

		public override void @as(string text)
		{
			if (listener != null)
			{
				listener.d(text);
			}
		}

		public override void at(string text)
		{
			if (listener != null)
			{
				listener.e(text);
			}
		}

		public override void au(string first, string second)
		{
			if (listener != null)
			{
				listener.b(first, second);
			}
		}

		public override void av(string first, string second, string third, bool flag)
		{
			if (listener != null)
			{
				listener.b(first, second, third, flag);
			}
		}

		public override void aw(string text)
		{
			if (listener != null)
			{
				listener.b("", text, "", false);
			}
		}

		public override void ax(string first, string second)
		{
			if (listener != null)
			{
				listener.c(first, second);
			}
		}

		public override void cb(byte[] data, string first, string second, string third, bool[] flags)
		{
			if (listener != null)
			{
				listener.a(data, first, second, third, flags);
			}
		}

		public override void ca(string text)
		{
			if (listener != null)
			{
				listener.f(text);
			}
		}
	}
}
