/*
 * Plain data for one membership offer: name, icon, price, times, description, ID and a numeric
 * value, with Price and Times kept as text.
 */
namespace VideoConverter.Model
{
    public class VipDesModel
    {
        public string  Name { get; set; }
        public string Icon { get; set; }
        public string  Price { get; set; }
        public string  Times { get; set; }
        public string Des { set; get; }
        
        public int ID { set; get; }
        
        public double Value { get; set; }
    }
}
