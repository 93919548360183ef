/*
 * One format entry, with its icon and its list of quality choices.
 */
using System.Collections.Generic;

namespace VideoConverter.Model
{
public class FormatsItem
{
        public string ForamtIcon { get; set; }
        public string Foramt { get; set; }
        public List<FormatDetailInfosItem> FormatDetailInfos { get; set; }
    }
}
