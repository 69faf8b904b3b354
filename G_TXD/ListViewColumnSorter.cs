namespace G_TXD
{
    /// <summary>
    /// The column sorter an Archive keeps for its list (Archive.Sorter); the list is shown in
    /// archive order, and nothing here reads or sets a sort.
    /// </summary>
    public class ListViewColumnSorter
    {
    }
}
