/*
 * Holds the data passed to the event handlers of an Azure request component: connection and status
 * changes, HTTP headers and redirects, server certificate checks, and XML parsing callbacks. Each
 * class keeps its values in internal fields, which only code in the same assembly can fill in, and
 * exposes them through get-only properties. Just three properties have setters, the entity value
 * and the two Accept flags, so those are the only places where a handler can write a value back
 * into the object it receives.
 */
namespace nsoftware.InAzure {
	using System;

	#region EventArg Classes

	public class AzurerequestConnectionStatusEventArgs : System.EventArgs {
		/// <summary>
		/// Like every underscored field here, it starts as null, 0 or false. A handler sees that
		/// default unless internal code assigned the field before raising the event.
		/// </summary>
		internal string _ConnectionEvent = null;
		public string ConnectionEvent { get { return _ConnectionEvent; } }

		/// <summary>
		/// Stays 0 when no code was assigned, so a handler cannot tell "unset" apart from a real
		/// code of 0.
		/// </summary>
		internal int _StatusCode = 0;
		public int StatusCode { get { return _StatusCode; } }

		internal string _Description = null;
		public string Description { get { return _Description; } }

	} // AzurerequestConnectionStatusEventArgs

	public class AzurerequestDisconnectedEventArgs : System.EventArgs {
		internal int _StatusCode = 0;
		public int StatusCode { get { return _StatusCode; } }

		internal string _Description = null;
		public string Description { get { return _Description; } }

	} // AzurerequestDisconnectedEventArgs

	public class AzurerequestEndElementEventArgs : System.EventArgs {
		internal string _Namespace = null;
		public string Namespace { get { return _Namespace; } }

		internal string _Element = null;
		public string Element { get { return _Element; } }

		internal string _QName = null;
		public string QName { get { return _QName; } }

		/// <summary>
		/// End events carry the same four fields as start events, so one handler can match the two
		/// by Namespace, Element and QName.
		/// </summary>
		internal bool _IsEmpty = false;
		public bool IsEmpty { get { return _IsEmpty; } }

	} // AzurerequestEndElementEventArgs

	public class AzurerequestEndPrefixMappingEventArgs : System.EventArgs {
		internal string _Prefix = null;
		public string Prefix { get { return _Prefix; } }

	} // AzurerequestEndPrefixMappingEventArgs

	public class AzurerequestErrorEventArgs : System.EventArgs {
		internal int _ErrorCode = 0;
		public int ErrorCode { get { return _ErrorCode; } }

		internal string _Description = null;
		public string Description { get { return _Description; } }

	} // AzurerequestErrorEventArgs

	public class AzurerequestEvalEntityEventArgs : System.EventArgs {
		internal string _Entity = null;
		public string Entity { get { return _Entity; } }

		internal string _Value = null;
		/// <summary>
		/// This setter lets a handler replace the value for Entity. Whatever the handler assigns
		/// last is what the object holds afterwards, and null is stored as is.
		/// </summary>
		public string Value { 
			get { return _Value; }
			set { _Value = value; }
		}

	} // AzurerequestEvalEntityEventArgs

	public class AzurerequestHeaderEventArgs : System.EventArgs {
		internal string _Field = null;
		public string Field { get { return _Field; } }

		internal string _Value = null;
		public string Value { get { return _Value; } }

	} // AzurerequestHeaderEventArgs

	public class AzurerequestIgnorableWhitespaceEventArgs : System.EventArgs {
		internal string _Text = null;
		public string Text { get { return _Text; } }

	} // AzurerequestIgnorableWhitespaceEventArgs

	public class AzurerequestMetaEventArgs : System.EventArgs {
		internal string _Text = null;
		public string Text { get { return _Text; } }

	} // AzurerequestMetaEventArgs

	public class AzurerequestPIEventArgs : System.EventArgs {
		internal string _Text = null;
		public string Text { get { return _Text; } }

	} // AzurerequestPIEventArgs

	public class AzurerequestRedirectEventArgs : System.EventArgs {
		internal string _Location = null;
		public string Location { get { return _Location; } }

		/// <summary>
		/// Accept starts false, so a handler that never sets it leaves the redirect marked as not
		/// accepted.
		/// </summary>
		internal bool _Accept = false;
		public bool Accept { 
			get { return _Accept; }
			set { _Accept = value; }
		}

	} // AzurerequestRedirectEventArgs

	public class AzurerequestSpecialSectionEventArgs : System.EventArgs {
		internal string _SectionId = null;
		public string SectionId { get { return _SectionId; } }

		internal string _Text = null;
		public string Text { get { return _Text; } }

	} // AzurerequestSpecialSectionEventArgs

	public class AzurerequestSSLServerAuthenticationEventArgs : System.EventArgs {
		/// <summary>
		/// Arrays are reference types, so the getter hands out the stored array itself, and changes
		/// a caller makes to its elements show through both CertEncodedB and CertEncoded.
		/// </summary>
		internal byte[] _CertEncodedB = null;
		public byte[] CertEncodedB { get { return _CertEncodedB; } }
		/// <summary>
		/// Built from CertEncodedB by ByteText.FromBytes on every read and never cached, so each
		/// access converts the bytes again.
		/// </summary>
		public string CertEncoded { get { return nsoftware.core.j2cs.ByteText.FromBytes(CertEncodedB); } }

		internal string _CertSubject = null;
		public string CertSubject { get { return _CertSubject; } }

		internal string _CertIssuer = null;
		public string CertIssuer { get { return _CertIssuer; } }

		internal string _Status = null;
		public string Status { get { return _Status; } }

		internal bool _Accept = false;
		/// <summary>
		/// Starts false, so the certificate stays marked as not accepted unless a handler sets this
		/// to true. Status holds text for the handler to check before deciding.
		/// </summary>
		public bool Accept { 
			get { return _Accept; }
			set { _Accept = value; }
		}

	} // AzurerequestSSLServerAuthenticationEventArgs

	public class AzurerequestSSLStatusEventArgs : System.EventArgs {
		internal string _Message = null;
		public string Message { get { return _Message; } }

	} // AzurerequestSSLStatusEventArgs

	public class AzurerequestStartElementEventArgs : System.EventArgs {
		internal string _Namespace = null;
		public string Namespace { get { return _Namespace; } }

		internal string _Element = null;
		public string Element { get { return _Element; } }

		internal string _QName = null;
		public string QName { get { return _QName; } }

		/// <summary>
		/// Unlike the other start and end events, this pair carries a flag telling whether the
		/// element was empty.
		/// </summary>
		internal bool _IsEmpty = false;
		public bool IsEmpty { get { return _IsEmpty; } }

	} // AzurerequestStartElementEventArgs

	public class AzurerequestStartPrefixMappingEventArgs : System.EventArgs {
		internal string _Prefix = null;
		public string Prefix { get { return _Prefix; } }

		/// <summary>
		/// This event pairs Prefix with URI. The matching end event in
		/// AzurerequestEndPrefixMappingEventArgs carries only Prefix.
		/// </summary>
		internal string _URI = null;
		public string URI { get { return _URI; } }

	} // AzurerequestStartPrefixMappingEventArgs

	public class AzurerequestStatusEventArgs : System.EventArgs {
		/// <summary>
		/// HTTPVersion is kept as a string, separate from the numeric StatusCode and the
		/// Description text.
		/// </summary>
		internal string _HTTPVersion = null;
		public string HTTPVersion { get { return _HTTPVersion; } }

		internal int _StatusCode = 0;
		public int StatusCode { get { return _StatusCode; } }

		internal string _Description = null;
		public string Description { get { return _Description; } }

	} // AzurerequestStatusEventArgs

	#endregion //EventArgs Classes

}
