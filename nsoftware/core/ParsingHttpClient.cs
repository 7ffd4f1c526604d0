/*
 * Sends HTTP requests and, once the response arrives, parses its body with one of two parsers
 * chosen by the content type string from bq(). XML goes to qw, JSON goes to json, and any other
 * body is handed raw to al. The flag c records which parser ran last, and the shared accessors
 * read from that parser. If xPath is set and matches the parsed result, a0 or a moves to it and
 * throws ibz10eg with code 0. Most other methods forward callbacks to listener, and do nothing
 * when it is absent.
 */
using System;
using nsoftware.core.j2cs;

namespace nsoftware.core {
	internal class ParsingHttpClient : HttpConnection, ibz10dl, ibz10a4 {
		protected internal ibz10g1 qw;
		private JsonParser json;
		private ibz10c4 listener;
		private String xPath;
		/// <summary>
		/// Starts true, so the accessors read from qw until a JSON parse clears it.
		/// </summary>
		protected internal bool c = true;

		public ParsingHttpClient(Object owner, Object context): base(owner, context) {
			// The listener is set only when the owner implements ibz10c4; otherwise every
			// forwarding method below does nothing.
			if (owner is ibz10c4)
				listener = (ibz10c4) owner;
			qw = new ibz10g1(this, ((ibz10a3)this).w);
			json = new JsonParser(this, ((ibz10a3)this).w);
			// Any ibz10eg thrown while b2 resets state is discarded, so construction still
			// completes.
			try {
				this.b2();
			}
			catch (ibz10eg) {
			}
		}

		/// <summary>
		/// For From and CacheContent, a read (setting.c() true) returns hk followed by the current
		/// value, and a write stores it. ParseJSON acts only on a write, where it reparses the
		/// current body as JSON. Any other name goes to the base class.
		/// </summary>
		protected internal override String c5(ibz10c5 setting) {
			if (setting.a("From")) {
				if (setting.c())
					return ibz10a3.hk + this.b4();
				else
					this.af(setting.g());
			}
			else if (setting.a("CacheContent")) {
				if (setting.c())
					return ibz10a3.hk + qw.ac();
				else
					qw.c(setting.e());
			}
			else if (setting.a("ParseJSON")) {
				if (!setting.c()) {
					this.a();
				}
			}
			else
				return base.c5(setting);
			// Writes, and a read of ParseJSON, all end here and return hk alone.
			return ibz10a3.hk;
		}

		/// <summary>
		/// Both parsers are cleared here and xPath is emptied, so a stale path cannot trigger a
		/// throw on the next parse.
		/// </summary>
		public virtual void b2() {
			this.a(-1L);
			xPath = "";
			this.b(ibz10a3.b);
			base.e(4);
			this.y("text/xml");
			qw.ag();
			json.m();
		}

		public override void ag(String url) {
			this.a(url, 1);
		}

		public override void ah(String url) {
			this.a(url, 2);
		}

		public override void ai(String url) {
			this.a(url, 5);
		}

		/// <summary>
		/// ag, ah and ai pass codes 1, 2 and 5. Because "xml" is tested first, a content type
		/// containing both "xml" and "json" is parsed as XML.
		/// </summary>
		private void a(String url, int method) {
			this.ab(url);
			base.e(method);
			if (bq().IndexOf("xml") >= 0) {
				this.a0();
			}
			else if (bq().IndexOf("json") >= 0) {
				this.a();
			}
			else {
				this.al (bb ());
			}
		}

		/// <summary>
		/// Because c is set before parsing, an exception thrown by the parse still leaves the
		/// accessors pointed at qw.
		/// </summary>
		protected internal void a0() {
			c = true;
			qw.ag();
			qw.s(ibz10cn.c(this.bb()));
			if (xPath.Length > 0) {
				if (qw.h(xPath)) {
					qw.o(xPath);
					// This throw reaches the caller of ag, ah or ai, so a matching xPath ends the
					// request call with an exception.
					throw new ibz10eg(0, qw.y());
				}
			}
		}

		private void a() {
			c = false;
			json.m();
			json.l(ibz10cn.c(this.bb()));
			if (xPath.Length > 0) {
				if (json.g(xPath)) {
					json.i(xPath);
					throw new ibz10eg(0, json.c());
				}
			}
		}

		public String u(String name) {
			// Getters with no JSON counterpart return hk when the last parse was JSON.
			return c ? qw.j(name) : ibz10a3.hk;
		}

		public bool ba() {
			return qw.t();
		}

		public void d(bool value) {
			qw.d(value);
		}

		public bool a8() {
			return c ? qw.aj() : json.d();
		}

		public void e(bool value) {
			// The value goes to both parsers, so it holds whichever format is parsed next.
			qw.e(value);
			json.b(value);
		}

		public nsoftware.core.j2cs.ibz10i a2() {
			return c ? qw.aa() : new nsoftware.core.j2cs.ibz10i();
		}

		public nsoftware.core.j2cs.ibz10i ay() {
			if (c)
				return qw.p();
			else {
				// Each JSON entry becomes a new ibz10ei with a null parent and empty lists. The
				// node takes item.f() as its constructor argument and then receives item.d()
				// through node.e.
				nsoftware.core.j2cs.ibz10i items = json.f();
				nsoftware.core.j2cs.ibz10i result = new nsoftware.core.j2cs.ibz10i();
				for (int i = 0; i < items.a(); i++) {
					ibz10bh item = (ibz10bh) items.d(i);
					ibz10ei node = new ibz10ei((ibz10ei) null, "", item.f(), "", "", new nsoftware.core.j2cs.ibz10i(), new nsoftware.core.j2cs.ibz10i(), 0, 0);
					node.e(item.d());
					result.Add(node);
				}
				return result;
			}
		}

		public String a7() {
			return c ? qw.u() : json.k();
		}

		public String a5() {
			return c ? qw.ah() : ibz10a3.hk;
		}

		public String a3() {
			return c ? qw.s() : json.i();
		}

		public String a6() {
			return c ? qw.ai() : json.h();
		}

		public void v(String path) {
			if (c) {
				qw.o(path);
			}
			else {
				json.i(path);
			}
		}

		public String ax() {
			return c ? qw.af() : ibz10a3.hk;
		}

		public String a1() {
			return c ? qw.ab() : json.l();
		}

		public String az() {
			return c ? qw.y() : json.c();
		}

		public nsoftware.core.j2cs.ibz10i a9() {
			return c ? qw.o() : new nsoftware.core.j2cs.ibz10i();
		}

		public String a4() {
			return xPath;
		}

		public void w(String path) {
			xPath = path;
		}

		public override void b3(int code, String text) {
			if (listener != null) {
				listener.a(code, text);
			}
		}

		public override void a4(String text, int code, String detail, String extra) {
			if (listener != null) {
				listener.a(text, code, detail);
			}
		}

		public override void aj(String text, bool[] flags) {
			if (listener != null)
				listener.a(text, flags);
		}

		public override void b4(int code, String text) {
			if (listener != null) {
				listener.b(code, text);
			}
		}

		public override void b6(String name, String value) {
			// Skipped when listener is null or when hp is set.
			if (!(listener == null || hp != null)) {
				listener.a(name, value);
			}
		}

		public override void ak(String first, String second, String third, String fourth, String fifth, bool flag) {
			if (!(listener == null || hp != null)) {
				listener.a(first, second, third, fourth, fifth, flag);
			}
		}

		public override void c1(int code, String text) {
			if (listener != null) {
				listener.c(code, text);
			}
		}

		public override void b9(String text, int code, String detail) {
			if (listener != null) {
				listener.b(text, code, detail);
			}
		}

		public virtual void al(byte[] data) {
			if (listener != null) {
				listener.a(data);
			}
		}

		public virtual void am(String text) {
			if (listener != null) {
				listener.a(text);
			}
		}

		public virtual void an(String space, String name, String qualifiedName, bool flag) {
			if (listener != null) {
				listener.a(space, name, qualifiedName, flag);
			}
		}

		public virtual void ao(String name) {
			if (listener != null) {
				// Reuses the four-argument listener.a with an empty first and third argument and
				// false as the flag.
				listener.a("", name, "", false);
			}
		}

		public virtual void ap(String text) {
			if (listener != null) {
				listener.b(text);
			}
		}

		public virtual void aq(String name, String[] values) {
			if (listener != null) {
				listener.a(name, values);
			}
		}

		public virtual void ar(String text) {
			if (listener != null) {
				listener.c(text);
			}
		}

		public virtual void @as(String text) {
			if (listener != null) {
				listener.d(text);
			}
		}

		public virtual void at(String text) {
			if (listener != null) {
				listener.e(text);
			}
		}

		public virtual void au(String name, String value) {
			if (listener != null) {
				listener.b(name, value);
			}
		}

		public virtual void av(String space, String name, String qualifiedName, bool flag) {
			if (listener != null) {
				listener.b(space, name, qualifiedName, flag);
			}
		}

		public virtual void aw(String name) {
			if (listener != null) {
				// Mirrors ao, but calls listener.b instead.
				listener.b("", name, "", false);
			}
		}

		public virtual void ax(String name, String value) {
			if (listener != null) {
				listener.c(name, value);
			}
		}
	}
}
