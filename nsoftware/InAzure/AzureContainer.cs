/*
 * Wraps an inner record and exposes its fields as read-only string properties. AzureContainerList
 * builds wrappers through the internal constructor and reads the record back through Unwrap, so a
 * list and the wrappers it hands out share the same record. Clone copies that record, Dispose
 * releases it, and the two designer helpers forward to it.
 */
using System;
using System.Drawing.Design;
using System.ComponentModel;
using System.Windows.Forms;
using nsoftware.core;

namespace nsoftware.InAzure {
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class AzureContainer: ICloneable, IDisposable, ibz10ai
	{
		private ibz10e0 obj = null;

		public AzureContainer() { obj = new ibz10e0(); }
		public AzureContainer(string name, string ETag, string URL, string lastModified) { obj = new ibz10e0(name, ETag, URL, lastModified); }

		/// <summary>
		/// Wraps the given record without copying it.
		/// </summary>
		internal AzureContainer(ibz10e0 obj) { this.obj = obj; }

		internal ibz10e0 Unwrap() { return obj; }

		[DefaultValue("")]
		public string ETag {
			get { return obj.a(); }
		}

		[DefaultValue("")]
		public string LastModified {
			get { return obj.d(); }
		}

		[DefaultValue("")]
		public string Name {
			get { return obj.c(); }
		}

		[DefaultValue("")]
		public string URL {
			get { return obj.b(); }
		}

		public void Dispose()
		{
			if(obj != null && obj is System.IDisposable)
				((System.IDisposable)obj).Dispose();
			obj = null; 
		}

		public object Clone() {
			return new AzureContainer((ibz10e0)obj.Clone());
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public string[] GetDescriptiveProps()
		{
			// Falls back to an empty array when the record does not implement ibz10ai.
			if (obj is ibz10ai)
				return ((ibz10ai)obj).GetDescriptiveProps();
			else
				return new string[0];
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool GetShouldSerialize()
		{
			if (obj is ibz10ai)
				return ((ibz10ai)obj).GetShouldSerialize();
			else
				return false;
		}
	}

}
