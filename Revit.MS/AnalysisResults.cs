/*
 * Bundles one member's analysis output, keyed by IMem, as a value type of public fields: shear,
 * moment, axial and torsion values plus a reinforcement value, a stud count and a stud type
 * string. It has no behaviour of its own, and the positional constructor fills every field in one
 * step.
 */
namespace Revit.MS
{
    public struct AnalysisResults
    {
        public int      IMem;
        public double   Fvx1;
        public double   Fvx2;
        public double   Fvy1;
        public double   Fvy2;
        public double   MxMax1;
        public double   MxMax2;
        public double   MxMaxInt;
        public double   MxMin1;
        public double   MxMin2;
        public double   MyMax1;
        public double   MyMax2;
        public double   MyMaxInt;
        public double   MyMin1;
        public double   MyMin2;
        public double   AxialComp;
        public double   AxialTen;
        public double   TorqMax1;
        public double   TorqMax2;
        public double   CompTransvReinf;
        public int      CompNoOfStuds;
        public string   CompStudType;

        /// <summary>
        /// Arguments map one to one, in order, onto the fields of the same name; the lowercase fvx
        /// and fvy parameters fill Fvx1, Fvx2, Fvy1 and Fvy2.
        /// </summary>
        public AnalysisResults(int IMem, double fvx1, double fvx2, double fvy1, double fvy2, 
            double MxMax1, double MxMax2, double MxMaxInt, double MxMin1, double MxMin2,
            double MyMax1, double MyMax2, double MyMaxInt, double MyMin1, double MyMin2,  
            double AxialComp, double AxailTen, double TorqMax1, double TorqMax2, double CompTransvReinf,
            int CompNoOfStuds, string CompStudType)
        {
            this.IMem = IMem;
            this.Fvx1 = fvx1;
            this.Fvx2 = fvx2;
            this.Fvy1 = fvy1;
            this.Fvy2 = fvy2;
            this.MxMax1 = MxMax1;
            this.MxMax2 = MxMax2;
            this.MxMaxInt = MxMaxInt;
            this.MxMin1 = MxMin1;
            this.MxMin2 = MxMin2;
            this.MyMax1 = MyMax1;
            this.MyMax2 = MyMax2;
            this.MyMaxInt = MyMaxInt;
            this.MyMin1 = MyMin1;
            this.MyMin2 = MyMin2;
            this.AxialComp = AxialComp;
            // The tension value arrives through the parameter spelled AxailTen.
            this.AxialTen = AxailTen;
            this.TorqMax1 = TorqMax1;
            this.TorqMax2 = TorqMax2;
            this.CompTransvReinf = CompTransvReinf;
            this.CompNoOfStuds = CompNoOfStuds;
            this.CompStudType = CompStudType;
        }

    }
}
