/*
 * Declares a result holder with error text, output file path and success flag, plus an attribute
 * whose constructor keeps nothing of its string argument.
 */
using System;
using System.Web;
using System.Web.Services;

using cyvoDex;
using System.Data.SqlClient;
using EEBRegIn_MM_02;
using AssemblyAttributes;
using System.Runtime.CompilerServices;
using iTextSharp.text.pdf;


namespace cyvoDex
{
    public class Response
    {
        /// <summary>
        /// Starts as an empty string, not null, unlike OutputFile.
        /// </summary>
        public string Error_Detail = "";
        public string OutputFile = null;
        public bool Result = false;
    }
}

namespace AssemblyAttributes
{
    class AssemblyInfoAttribute : Attribute
    {
        /// <summary>
        /// The string is not stored, so it cannot be read back from the attribute.
        /// </summary>
        public AssemblyInfoAttribute(string str)
        {

        }
    }
}
