/*
 * Groups together the format entries that belong to one FormatCategory.
 */
using System.Collections.Generic;
using VideoConverter.Enums;

namespace VideoConverter.Model
{
public class MediaFormatsItem
{
        public FormatCategory Category { get; set; }
        public List<FormatsItem> Formats { get; set; }
    }
}
