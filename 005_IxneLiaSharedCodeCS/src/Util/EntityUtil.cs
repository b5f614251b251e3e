using System;
using System.Reflection;

namespace IxneLia.SharedCodeCS.Util {
  /// <summary>
  /// Summary description for EntityUtil.
  /// </summary>
  public class EntityUtil {
    /// <summary>
    /// A shallow copy of public string, bool and int fields only. Other fields and all properties
    /// keep the defaults of the new instance. The type needs a public parameterless constructor.
    /// Null input returns null.
    /// </summary>
    public static object CloneEntity(object entity) {
      object cloned = null;
      if (entity != null) {
        // create a new instance of the original entity
        Type type = entity.GetType();
        cloned = System.Activator.CreateInstance(type);

        // pull out all of the fields for the original entity
        FieldInfo[] fields = type.GetFields();
        foreach (FieldInfo field in fields) {
          string ft = field.FieldType.ToString();
          // Matching is by exact type name, so Int64, nullable and enum fields are skipped.
          if (ft == "System.String" || ft == "System.Boolean" || ft == "System.Int32") {
            object originalValue = field.GetValue(entity);
            type.GetField(field.Name).SetValue(cloned,originalValue);
          }
        }
      }
      return cloned;
    }
  }
}
