namespace LordaTia
{
    partial class WordAction
    {
        // Case1: Insert - Information
        private void case1()
        {
            // The lines after the key are the information, printed one paragraph each.
            for (int i = 1; i < contents.Length; i++)
            {
                print.case1(contents[i] + "\r\n");
            }
        }
    }
}
