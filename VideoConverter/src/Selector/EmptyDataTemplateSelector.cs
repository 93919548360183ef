/*
 * Chooses a WPF data template per item: a null item gets EmptyTemplate, and any other item gets
 * DataTemplate whatever its type or content.
 */
namespace VideoConverter.Selector
{
public class EmptyDataTemplateSelector : System.Windows.Controls.DataTemplateSelector
{
    public System.Windows.DataTemplate EmptyTemplate { get; set; }
    public System.Windows.DataTemplate DataTemplate { get; set; }

    public override System.Windows.DataTemplate SelectTemplate(object item, System.Windows.DependencyObject container)
        {
            if (item == null)
            {
                return EmptyTemplate;
            }
            else
            {
                return DataTemplate;
            }
        }
    }
}
