/*
 * Design-time editor whose EditValue passes a fixed identifier, the context, provider and value to
 * the inherited ShowAbout and returns its result.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms.Design;
using nsoftware.core;
namespace nsoftware.InAzure {
  [ComVisible(false)]
  public class AboutTableTypeEditor:AboutEditorBase {
    public override Object EditValue(ITypeDescriptorContext context,
        IServiceProvider provider, Object value) {
      return ShowAbout(0xd, context, provider, value);
    }
  }
}
