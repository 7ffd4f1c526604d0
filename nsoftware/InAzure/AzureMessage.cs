/*
 * Wraps an inner message record and exposes its seven fields as read-only properties, all strings
 * except DequeueCount. AzureMessageList creates wrappers over existing records through the
 * internal constructor and takes the records back out through Unwrap, so a wrapper and the list
 * share one record. Clone wraps a copy of the record, while Dispose releases it.
 */
using System;
using System.Drawing.Design;
using System.ComponentModel;
using System.Windows.Forms;
using nsoftware.core;

namespace nsoftware.InAzure {
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class AzureMessage: ICloneable, IDisposable, ibz10ai
	{
		private ibz10f6 obj = null;

		public AzureMessage() { obj = new ibz10f6(); }
		/// <summary>
		/// Passes all seven values straight to the record's constructor in the same order.
		/// </summary>
		public AzureMessage(string id, string insertionTime, string expirationTime, string popReceipt, string timeNextVisible, int dequeueCount, string text) { obj = new ibz10f6(id, insertionTime, expirationTime, popReceipt, timeNextVisible, dequeueCount, text); }

		internal AzureMessage(ibz10f6 obj) { this.obj = obj; }

		internal ibz10f6 Unwrap() { return obj; }

		[DefaultValue(0)]
		public int DequeueCount {
			get { return obj.b(); }
		}

		[DefaultValue("")]
		public string ExpirationTime {
			get { return obj.f(); }
		}

		[DefaultValue("")]
		public string Id {
			get { return obj.g(); }
		}

		[DefaultValue("")]
		public string InsertionTime {
			get { return obj.e(); }
		}

		[DefaultValue("")]
		public string PopReceipt {
			get { return obj.d(); }
		}

		[DefaultValue("")]
		public string Text {
			get { return obj.a(); }
		}

		[DefaultValue("")]
		public string TimeNextVisible {
			get { return obj.c(); }
		}

		public void Dispose()
		{
			if(obj != null && obj is System.IDisposable)
				((System.IDisposable)obj).Dispose();
			obj = null; 
		}

		public object Clone() {
			// Produces an independent wrapper by cloning the inner record rather than sharing it.
			return new AzureMessage((ibz10f6)obj.Clone());
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public string[] GetDescriptiveProps()
		{
			if (obj is ibz10ai)
				return ((ibz10ai)obj).GetDescriptiveProps();
			else
				return new string[0];
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool GetShouldSerialize()
		{
			// Returns false when the record does not implement ibz10ai.
			if (obj is ibz10ai)
				return ((ibz10ai)obj).GetShouldSerialize();
			else
				return false;
		}
	}

}
