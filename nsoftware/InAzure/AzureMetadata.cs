/*
 * Wraps an inner name and value pair record; it is the only wrapper here with settable properties.
 * AzureMetadataList wraps and unwraps records through the internal constructor and Unwrap, sharing
 * them rather than copying. Clone copies the record, and Dispose releases it.
 */
using System;
using System.Drawing.Design;
using System.ComponentModel;
using System.Windows.Forms;
using nsoftware.core;

namespace nsoftware.InAzure {
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class AzureMetadata: ICloneable, IDisposable, ibz10ai
	{
		private ibz10dd obj = null;

		public AzureMetadata() { obj = new ibz10dd(); }
		public AzureMetadata(string name, string value) { obj = new ibz10dd(name, value); }

		internal AzureMetadata(ibz10dd obj) { this.obj = obj; }

		internal ibz10dd Unwrap() { return obj; }

		[DefaultValue("")]
		public string Name {
			get { return obj.b(); }
			set {
				try
				{
					obj.b(value);
				}
				catch (ibz10eg e) {
					throw new InAzureException(e);
				}
			}
		}

		[DefaultValue("")]
		public string Value {
			get { return obj.a(); }
			set {
				try
				{
					obj.a(value);
				}
				catch (ibz10eg e) {
					throw new InAzureException(e);
				}
			}
		}

		public void Dispose()
		{
			// Sets obj to null even when the record is not disposable.
			if(obj != null && obj is System.IDisposable)
				((System.IDisposable)obj).Dispose();
			obj = null; 
		}

		public object Clone() {
			return new AzureMetadata((ibz10dd)obj.Clone());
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
			if (obj is ibz10ai)
				return ((ibz10ai)obj).GetShouldSerialize();
			else
				return false;
		}
	}

}
