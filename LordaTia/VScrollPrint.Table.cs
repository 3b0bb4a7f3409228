namespace LordaTia
{
    partial class VScrollPrint
    {
        // T - Text table
        private int caseT(int index)
        {
            // Resets Calculation text
            resetCalculation();
            // A run of "T" lines is one table, each line a row of tab-separated cells; the index
            // of the last line of the run is returned so the loop goes on after it.
            string rows = contents[index].Substring(1);
            while (index + 1 < contents.Length && contents[index + 1].StartsWith("T"))
            {
                index++;
                rows = rows + "\r\n" + contents[index].Substring(1);
            }
            TableRange tableRange = new TableRange();
            tableRange.convertToTable(rows);
            tableRange.exitTable();
            return index;
        }
    }
}
