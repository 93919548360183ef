/*
 * Top-level holder for the list of format categories.
 */
using System.Collections.Generic;

namespace VideoConverter.Model
{
public class Root
{
        public List<MediaFormatsItem> MediaFormats { get; set; }
    }
}
