/*
 * Inherits everything from BaseBuyVipModel and adds no members of its own.
 */
namespace MelreTix.ViewModel
{
    public class MicrosoftBuyVIPViewModel : BaseBuyVipModel
    {
        public MicrosoftBuyVIPViewModel()
        {
        }
    }
}
