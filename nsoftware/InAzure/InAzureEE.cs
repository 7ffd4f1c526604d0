using System;
using System.Web;
using nsoftware.core;
using System.Runtime.Serialization;
using System.ComponentModel;
using System.Security.Permissions;
using nsoftware.core.j2cs;

namespace nsoftware.InAzure {
	/// <summary>
	/// This exception is thrown when an error occurs in InAzure.Azurerequest.
	/// </summary>
	[Serializable]
	public class InAzureAzurerequestException: InAzureException {
		public InAzureAzurerequestException() {}
		public InAzureAzurerequestException(string msg) : base(msg) {}
		public InAzureAzurerequestException(string msg, Exception e) : base(msg, e) {}

		/// <summary>
		/// This class has no fields of its own; Code is restored by the base constructor.
		/// </summary>
		protected InAzureAzurerequestException(SerializationInfo info, StreamingContext context) : base(info, context) {}

		[SecurityPermission(SecurityAction.Demand, SerializationFormatter=true)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			// Only delegates, because the base class already writes the code.
			base.GetObjectData(info, context);
		}

		internal InAzureAzurerequestException(ibz10eg e) : base(e) {}
	}



	/// <summary>
	/// The set of event data sent as a parameter to the Characters event.
	/// </summary>
	public class AzurerequestCharactersEventArgs: EventArgs {
		/// <summary>
		/// The raw characters as sent from the remote host.
		/// </summary>
		public byte[] TextB {
			get { return _TextB; }
		}

		/// <summary>
		/// The character data as sent from the remote host.
		/// </summary>
		public string Text {
			// Decoded from TextB on every read rather than stored.
			get { return nsoftware.core.j2cs.ibz10a.a(TextB); }
		}

		/// <summary>
		/// Only code in this assembly can set it; the public property is read-only.
		/// </summary>
		internal byte[] _TextB = null;

		public AzurerequestCharactersEventArgs() {}
	}

	/// <summary>
	/// The set of event data sent as a parameter to the Comment event.
	/// </summary>
	public class AzurerequestCommentEventArgs: EventArgs {
		/// <summary>
		/// The text of the comment.
		/// </summary>
		public string Text {
			get { return _Text; }
		}

		internal string _Text = null;

		public AzurerequestCommentEventArgs() {}
	}

	/// <summary>
	/// The set of event data sent as a parameter to the Connected event.
	/// </summary>
	public class AzurerequestConnectedEventArgs: EventArgs {
		/// <summary>
		/// The status code returned by the server to the component's connection attempt. A value of 0 indicates the connection was successful.
		/// </summary>
		public int StatusCode {
			get { return _StatusCode; }
		}

		/// <summary>
		/// A description on the status of the connection attempt.
		/// </summary>
		public string Description {
			get { return _Description; }
		}

		/// <summary>
		/// StatusCode reads 0 until it is set, which is the value documented as success.
		/// </summary>
		internal int _StatusCode = 0;
		internal string _Description = null;

		public AzurerequestConnectedEventArgs() {}
	}

}
