using System;
using System.IO;
using cyvoDex;

// Signs a PDF with a certificate of the user's store, next to a text on its last page.
// Usage: SignExample.exe input.pdf SERIAL [text] [output.pdf]
class Program
{
    static void Main(string[] args)
    {
        string input = args[0];
        string text = args.Length > 2 ? args[2] : "Signatory";
        string output = args.Length > 3 ? args[3] : Path.ChangeExtension(input, ".signed.pdf");
        Response res = new WSign(input, text, Path.GetTempPath(), output).SignThis(args[1], "", "Anywhere", 0, "Approved", "Office");
        Console.WriteLine("Result: " + res.Result + ", Error_Detail: " + res.Error_Detail + ", signed file: " + output);
    }
}
