/*
 * Grid-specific update binding; its internal constructor hands an existing UpdateBinding to the
 * base constructor.
 */
namespace C1.Web.C1WebGrid
{
    using C1.Web.C1WebGrid.Data;

    public class GridUpdateBinding : UpdateBinding
    {
        public GridUpdateBinding()
        {
        }

        internal GridUpdateBinding(UpdateBinding binding) : base(binding)
        {
        }
    }
}
