using System;
using System.ComponentModel;
using System.Reflection;

namespace Shareable.utils
{
    public static class Reflection
    {
        private const BindingFlags Flags = BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase;

        public static object GetProperty(object target, string name)
        {
            return target.GetType().GetProperty(name, Flags).GetValue(target, null);
        }

        /// <summary>
        /// Sets a property, converting the value to the property's type when it is of another (text to a number, say).
        /// </summary>
        public static void SetProperty(object target, string name, object value)
        {
            PropertyInfo property = target.GetType().GetProperty(name, Flags);
            if (value != null && !property.PropertyType.IsInstanceOfType(value))
            {
                value = value is string
                    ? TypeDescriptor.GetConverter(property.PropertyType).ConvertFromInvariantString((string)value)
                    : Convert.ChangeType(value, property.PropertyType);
            }
            property.SetValue(target, value, null);
        }
    }
}
