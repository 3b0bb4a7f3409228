/*
 * Builds a table from short codes, mostly "~"-prefixed names, to Greek letters, math signs and
 * superscripts. It then uses the table in three ways: rewriting every code found inside the lines
 * of an array, looking up one exact code, or matching a code without its first character and
 * sending the result to Range.masterkeySymbolG. Both constructors fill the table through setup, so
 * each Identifier carries its own copy. Only the input that suits the method is set: fileContents
 * for replaceLines, text for getSymbol and masterkeySymbol. The static keepSymbol flag is read and
 * cleared during construction, so it affects just the next instance built.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Word = Microsoft.Office.Interop.Word;

namespace LordaTia
{
    class Identifier
    {
        private string text;
        private string[] fileContents;
        private Dictionary<string, string> myIdentifiers;
        /// <summary>
        /// Read by generalSymbols during construction: when true, the "®" entry is not added, so
        /// "®" survives replaceLines. generalSymbols then sets it back to false, so a caller must
        /// set it again before each Identifier that should keep the sign.
        /// </summary>
        public static bool keepSymbol = false;
        private string todo = "Hence Rub0";
        /// <summary>
        /// Takes the lines for replaceLines; the array is edited in place and returned, so the
        /// caller's array changes as well.
        /// </summary>
        public Identifier(string[] fileContents)
        {
            this.fileContents = fileContents;
            setup();
        }

        /// <summary>
        /// Takes one code for getSymbol or masterkeySymbol; fileContents stays null in such an
        /// instance, so replaceLines would throw on it.
        /// </summary>
        public Identifier(string text)
        {
            this.text = text;
            setup();            
        }
        
        //You need to call lowercase first
        private Dictionary<string, string> setup()
        {
            // A new dictionary is made on each call. Dictionary.Add throws ArgumentException on a
            // repeated key, so every code must be unique across all three tables.
            myIdentifiers = new Dictionary<string, string>();            
            // The long names go in before the short codes of generalSymbols because replaceSymbols
            // applies each key as a substring, in the dictionary's enumeration order. "~Tau"
            // contains "~T", so if "~T" ran first the result would be "τau" rather than "τ".
            lowerCaseSymbols();
            upperCaseSymbols();
            generalSymbols();
            return myIdentifiers;
        }

        private void generalSymbols()
        {
            //starred(•)
            myIdentifiers.Add("*", "•");
            //sqrt(√)
            myIdentifiers.Add("~Ö", "√");
            //alpha(α)
            myIdentifiers.Add("~a", "α");
            //beta(β)
            myIdentifiers.Add("~b", "β");
            //c
            myIdentifiers.Add("~c", "c");
            //delta(δ)
            myIdentifiers.Add("~d", "δ");
            //epsilon(ε)
            myIdentifiers.Add("~e", "ε");
            //phi(φ)
            myIdentifiers.Add("~f", "Φ");//"ϕ", symbol font - changed this to Capital.
            //gamma(γ)
            myIdentifiers.Add("~g", "γ");
            //lambda(λ)
            myIdentifiers.Add("~l", "λ");
            //theta(θ)
            myIdentifiers.Add("~q", "θ");
            //tau(τ)
            myIdentifiers.Add("~T", "τ");
            // "~T" and "~t" both give τ, and "~f" gives a capital Φ.
            myIdentifiers.Add("~t", "τ");
            //sigma(σ)
            myIdentifiers.Add("~s", "σ");
            //Sigma(Σ)
            myIdentifiers.Add("~S", "Σ");
            //omega(ω)
            myIdentifiers.Add("~w", "ω");
            //squared(²)
            myIdentifiers.Add("²", "²");
            //cubed(³)
            myIdentifiers.Add("³", "³");
            //Perpendicular
            myIdentifiers.Add("~^", "⊥");
            // LwE
            myIdentifiers.Add("~£", "≤");
            //squared
            myIdentifiers.Add("m2", "m²");
            //cubed
            myIdentifiers.Add("m3", "m³");
            //degree
            myIdentifiers.Add("~Deg", "°");

            //Registered symbol
            if (!keepSymbol)
            {
                // An empty value makes replaceSymbols delete every "®".
                myIdentifiers.Add("®", "");
            }
            else
            {
                keepSymbol = false;
            }
        }

        /// <summary>
        /// All-capital codes give the capital letters, and the title-case codes of lowerCaseSymbols
        /// give the small ones, so "~PI" gives Π and "~Pi" gives π. "~OMIGA" maps to the empty
        /// string, so it is simply removed from text.
        /// </summary>
        private void upperCaseSymbols()
        {
            //alpha(α)
            myIdentifiers.Add("~ALPHA", "Α");
            //beta(β)
            myIdentifiers.Add("~BETA", "Β");
            //chi(χ)
            myIdentifiers.Add("~CHI", "Χ");
            //delta(δ)
            myIdentifiers.Add("~DELTA", "Δ");
            //epsilon(ε)
            myIdentifiers.Add("~EPSILON", "Ε");
            //phi(φ)
            myIdentifiers.Add("~PHI", "Φ");
            //gamma(γ)
            myIdentifiers.Add("~GAMMA", "Γ");
            //eta
            myIdentifiers.Add("~ETA", "Η");
            //iota(ι)
            myIdentifiers.Add("~IOTA", "Ι");
            //fi(φ)
            myIdentifiers.Add("~FI", "Φ");
            //kappa
            myIdentifiers.Add("~KAPPA", "Κ");
            //lambda(λ)
            myIdentifiers.Add("~LAMBDA", "Λ");
            //mu
            myIdentifiers.Add("~MU", "Μ");
            //nu
            myIdentifiers.Add("~NU", "Ν");
            //omicron
            myIdentifiers.Add("~OMICRON", "Ο");
            //pi
            myIdentifiers.Add("~PI", "Π");
            //theta
            myIdentifiers.Add("~THETA", "Θ");
            //rho
            myIdentifiers.Add("~RHO", "Ρ");
            //sigma
            myIdentifiers.Add("~SIGMA", "Σ");
            //tau
            myIdentifiers.Add("~TAU", "Τ");
            //upsilon(υ)
            myIdentifiers.Add("~UPSILON", "Υ");
            //Omiga
            myIdentifiers.Add("~OMIGA", "");
            //Omega
            myIdentifiers.Add("~OMEGA", "Ω");
            //xi(ξ)
            myIdentifiers.Add("~XI", "Ξ");
            //psi(ψ)
            myIdentifiers.Add("~PSI", "Ψ");
            //zeta(ζ)
            myIdentifiers.Add("~ZETA", "Ζ");
        }

        /// <summary>
        /// "~Phi" and "~Fi" both give φ, and "~Omiga" maps to the empty string, as its capital form
        /// does.
        /// </summary>
        private void lowerCaseSymbols()
        {
            //alpha(α)
            myIdentifiers.Add("~Alpha", "α");
            //beta(β)
            myIdentifiers.Add("~Beta", "β");
            //chi(χ)
            myIdentifiers.Add("~Chi", "χ");
            //delta(δ)
            myIdentifiers.Add("~Delta", "δ");
            //epsilon(ε)
            myIdentifiers.Add("~Epsilon", "ε");
            //phi(φ)
            myIdentifiers.Add("~Phi", "φ");
            //gamma(γ)
            myIdentifiers.Add("~Gamma", "γ");
            //eta
            myIdentifiers.Add("~Eta", "η");
            //iota(ι)
            myIdentifiers.Add("~Iota", "ι");
            //fi(φ)
            myIdentifiers.Add("~Fi", "φ");
            //kappa
            myIdentifiers.Add("~Kappa", "κ");
            //lambda(λ)
            myIdentifiers.Add("~Lambda", "λ");
            //mu
            myIdentifiers.Add("~Mu", "μ");
            //nu
            myIdentifiers.Add("~Nu", "ν");
            //omicron
            myIdentifiers.Add("~Omicron", "ο");
            //pi
            myIdentifiers.Add("~Pi", "π");
            //theta
            myIdentifiers.Add("~Theta", "θ");
            //rho
            myIdentifiers.Add("~Rho", "ρ");
            //sigma
            myIdentifiers.Add("~Sigma", "σ");
            //tau
            myIdentifiers.Add("~Tau", "τ");
            //upsilon(υ)
            myIdentifiers.Add("~Upsilon", "υ");
            //Omiga
            myIdentifiers.Add("~Omiga", "");
            //Omega
            myIdentifiers.Add("~Omega", "ω");
            //xi(ξ)
            myIdentifiers.Add("~Xi", "ξ");
            //psi(ψ)
            myIdentifiers.Add("~Psi", "ψ");
            //zeta(ζ)
            myIdentifiers.Add("~Zeta", "ζ");
        }

        //Only replace symbols if there are any identifiers on that line
        //Use Identifier(line)
        private string replaceSymbols(string line)
        {            
            //Regular Check
            foreach (KeyValuePair<string, string> identifier in myIdentifiers)
            {
                // Contains is an ordinal, case-sensitive substring test, so a key matches
                // anywhere, not only as a whole word: "mm2" becomes "mm²", and every "*" becomes
                // "•". Each key works on the text as left by the keys before it.
                if (line.Contains(identifier.Key))
                {
                    // Replace substitutes every occurrence in the line, not only the first.
                    line = line.Replace(identifier.Key, identifier.Value);
                }
            }            
            return line;
        }

        //Replace symbols in each row
        //Use replaceLines()
        public string[] replaceLines()
        {
            // The bound stops at Length - 1, so the final element is returned as it was read. An
            // empty array runs no iterations.
            for (int i = 0; i < fileContents.Length - 1; i++)
            {                
                fileContents[i] = replaceSymbols(fileContents[i]);
            }
            return fileContents;
        }

        /// <summary>
        /// Compares text with each key minus its first character, so "Alpha" matches "~Alpha" and
        /// prints α. For keys that do not start with "~", the dropped character belongs to the code
        /// itself, so "2" matches "m2" and prints "m²". Each matching key triggers its own call to
        /// masterkeySymbolG.
        /// </summary>
        public void masterkeySymbol()
        {
            bool found = false;
            Range rng = new Range();

            foreach (KeyValuePair<string, string> identifier in myIdentifiers)
            {
                if (text == identifier.Key.Substring(1))
                {
                    rng.masterkeySymbolG(identifier.Value);
                    found = true;
                }
            }

            // Text that matches no key is printed unchanged.
            if (!found)
            {
                rng.masterkeySymbolG(text);
            }             
        }

        /// <summary>
        /// Needs the full key including "~", unlike masterkeySymbol. Returns the empty string when
        /// no key matches, so callers that append the result add nothing for an unknown code.
        /// </summary>
        public string getSymbol()
        {
            foreach (KeyValuePair<string, string> identifier in myIdentifiers)
            {
                if (text == identifier.Key)
                {                    
                    return identifier.Value;
                }
            }
            return "";
        }

    }
}
