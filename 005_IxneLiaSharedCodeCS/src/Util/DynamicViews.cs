using System;
using System.Windows.Forms;
using System.Collections;

namespace IxneLia.SharedCodeCS.Util {

  // Allows you to register dynamic views that will be updated by the timer

  public class DynamicViews {
    protected ArrayList dynamicViews = new ArrayList();

    public System.Collections.ArrayList Views {
      get { return dynamicViews; }
    }

    /// <summary>
    /// Duplicates are allowed. The same view can be registered twice and needs two removals.
    /// </summary>
    public void RegisterDynamicView(View view) {
      dynamicViews.Add(view);
    }
     
    public void DisposeView(View view) {
      // Removing a view that was never registered throws instead of being ignored. Remove takes
      // out only the first match.
      if (dynamicViews.Contains(view)) {
        dynamicViews.Remove(view);
      } else {
        throw new ApplicationException("The view you are trying to remove does not exist.");            
      }
    }
  }
}
