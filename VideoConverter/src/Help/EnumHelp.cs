/*
 * The Description text of an enum value (its name when it has none), such as "30 FPS " for
 * RateEnum.thirtyFPS.
 */
using System;
using System.ComponentModel;
using System.Reflection;

namespace VideoConverter.Help
{
    public class EnumHelp
    {
        public static string GetEnumDescription(Enum value)
        {
            FieldInfo field = value.GetType().GetField(value.ToString());
            return field?.GetCustomAttribute<DescriptionAttribute>()?.Description ?? value.ToString();
        }
    }
}
