/*
 * Defines the library's exception type, which carries a numeric error code, and the design-time
 * property editors that open a modal form to edit a certificate or a multiline string. Each editor
 * gets its form from CreateForm and reads the result back through GetValue.
 */
using System;
using System.Web;
using nsoftware.core;
using System.Runtime.Serialization;
using System.Security.Permissions;
using nsoftware.core.j2cs;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms;
using System.ComponentModel;

namespace nsoftware.InAzure {
	/// <summary>
	/// This exception is thrown when an error occurs in InAzure.
	/// </summary>
	[Serializable]
	public class InAzureException: SystemException {
		/// <summary>
		/// Restores the code saved by GetObjectData below, so the "code" key must match in both
		/// places.
		/// </summary>
		protected InAzureException(SerializationInfo si, StreamingContext sc) : base(si, sc) {
			code = (int)si.GetValue("code", typeof(int));
		}

		[SecurityPermission(SecurityAction.Demand, SerializationFormatter=true)]
		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			base.GetObjectData(info, context);
			info.AddValue("code", code);
		}

		/// <summary>
		/// Walks InnerException past every ibz10eg wrapper and returns the first other exception,
		/// or null if the chain holds only wrappers.
		/// </summary>
		private static Exception GetOriginalException(Exception e) {
			for (; e != null && e is ibz10eg; e = e.InnerException) {}
			return e;
		}

		public InAzureException() {}
		public InAzureException(string msg) : this(msg, null) {}

		internal InAzureException(ibz10eg e) : this(e.b(), e) {}

		/// <summary>
		/// When e is an ibz10eg, its a() value becomes Code, but the inner exception recorded is
		/// the first non-ibz10eg one in its chain.
		/// </summary>
		public InAzureException(string msg, Exception e) : base(msg, GetOriginalException(e)) {
			if (e != null && e is ibz10eg)
				this.code = ((ibz10eg)e).a();
		}

		/// <summary>
		/// Stays -1 for exceptions not built from an ibz10eg.
		/// </summary>
		private int code = -1;

		public int Code {
			get { return code; }
		}
	}





	/// <summary>
	/// Base class for EditValue implementations.
	/// </summary>
	internal abstract class ModalUITypeEditor : UITypeEditor {

		[SecurityPermission(SecurityAction.LinkDemand)]
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context) {
			// The dialog is offered only when an object is actually being edited; otherwise the
			// base style applies.
			if (context != null && context.Instance != null)
				return UITypeEditorEditStyle.Modal;
			return base.GetEditStyle(context);
		}

		[SecurityPermission(SecurityAction.LinkDemand)]
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value) {
			// value is returned unchanged unless the editor service and form both exist and the
			// dialog ends with OK.
			if (context != null && context.Instance != null && provider != null) {
				IWindowsFormsEditorService service = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
				Form form = CreateForm(value);
				if (service != null && form != null) {
					if (service.ShowDialog(form) == DialogResult.OK) {
						value = GetValue(form);
					}
				}
				// The form is disposed whatever the dialog result was.
				if (form != null) form.Dispose();
			}
			return value;
		}
	
		protected abstract Form CreateForm(object value);
		protected abstract object GetValue(Form form);
	}




	/// <summary>
	/// Certificate property editor.
	/// </summary>
	internal class CertificateUITypeEditor : ModalUITypeEditor {

		protected override Form CreateForm(object value) {
			return new CertificateSelectorForm((Certificate)value);
		}

		protected override object GetValue(Form form) {
			return ((CertificateSelectorForm)form).Cert;
		}

	}


	internal class CertificateSelectorForm : ibz10fa {
		public CertificateSelectorForm(Certificate certificate) : base() {
			Cert = certificate;
		}

		/// <summary>
		/// Each read builds a new Certificate from c()'s result, or returns null; the setter hands
		/// d() the unwrapped value or null.
		/// </summary>
		public Certificate Cert {
			get {
				ibz10a6 cert = c();
				return cert != null ? new Certificate(cert) : null;
			}
			set {
				d(value != null ? value.Unwrap() : null);
			}
		}
	}




	/// <summary>
	/// Multiline property editor.
	/// </summary>
	internal class MultilineUITypeEditor : ModalUITypeEditor {

		protected override Form CreateForm(object value) {
			return new ibz10e5((string)value);
		}

		protected override object GetValue(Form form) {
			return ((ibz10e5)form).b();
		}

	}
}
