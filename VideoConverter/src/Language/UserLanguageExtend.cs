/*
 * Lists the languages of an enum whose fields carry a LanguageAttribute (Help/LanguageType), in
 * the order the enum declares them, for the language choice of the settings view.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using VideoConverter.Help;

namespace VideoConverter.Language
{
    public static class UserLanguageExtend
    {
        public static IEnumerable<LanguageModel> GetLanguageList<T>() where T : struct
        {
            foreach (FieldInfo field in typeof(T).GetFields(BindingFlags.Public | BindingFlags.Static))
            {
                var attribute = field.GetCustomAttribute<LanguageAttribute>();
                if (attribute == null)
                    continue;
                yield return new LanguageModel
                {
                    Val = Convert.ToInt32(field.GetValue(null)),
                    FieldName = field.Name,
                    DisplayName = attribute.DisplayName,
                    RegionCode = attribute.RegionCode,
                };
            }
        }
    }
}
