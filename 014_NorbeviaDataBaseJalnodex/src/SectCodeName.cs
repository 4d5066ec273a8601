using System;
using System.Collections.Generic;

namespace Norbevia.DataBase.Jalnodex
{
    /// <summary>
    /// Ssections 화면을 구성하는 DataBase
    /// </summary>
    public class SectCodeName
    {
        /// <summary>
        /// Backing field for INST. It stays null until the first read of INST creates the instance;
        /// every later read returns that same object.
        /// </summary>
        static SectCodeName _intance = null;

        /// <summary>
        /// Singletone으로 구현
        /// </summary>
        public static SectCodeName INST { get { if (_intance == null) { _intance = new SectCodeName(); } return _intance; } }

        /// <summary>
        /// H 형강
        /// </summary>
        /// <returns></returns>
        public List<String> GetHsteelList()
        {
            // A new list on each call, with entries kept in the order they are added, not sorted.
            List<String> codeList = new List<string>();

            // HW series, 21 entries.
            codeList.Add("HW 100x100x6/8");
            codeList.Add("HW 125x125x6.5/9");
            codeList.Add("HW 150x150x7/10");
            codeList.Add("HW 175x175x7.5/11");
            codeList.Add("HW 200x200x8/12");
            // Codes that share a first number, such as "HW 200x200x8/12" and "HW 200x204x12/12",
            // are separate entries, so a lookup has to match the whole string rather than its
            // start.
            codeList.Add("HW 200x204x12/12");
            codeList.Add("HW 250x250x9/14");
            codeList.Add("HW 250x255x14/14");
            codeList.Add("HW 294x302x12/12");
            codeList.Add("HW 300x300x10/15");
            codeList.Add("HW 300x305x15/15");
            codeList.Add("HW 344x348x10/16");
            codeList.Add("HW 350x350x12/19");
            codeList.Add("HW 388x402x15/15");
            codeList.Add("HW 394x398x11/18");
            codeList.Add("HW 400x400x13/21");
            codeList.Add("HW 400x408x21/21");
            codeList.Add("HW 414x405x18/28");
            codeList.Add("HW 428x407x20/35");
            codeList.Add("HW 458x417x30/50");
            codeList.Add("HW 498x432x45/70");

            // HN series, 34 entries. The order is not strictly by first number; for example, "HN
            // 400x150x8/13" comes before "HN 396x199x7/11".
            codeList.Add("HN 100x50x5/7");
            codeList.Add("HN 125x60x6/8");
            codeList.Add("HN 150x75x5/7");
            codeList.Add("HN 160x90x5/8");
            codeList.Add("HN 175x90x5/8");
            codeList.Add("HN 198x99x4.5/7");
            codeList.Add("HN 200x100x5.5/8");
            codeList.Add("HN 248x124x5/8");
            codeList.Add("HN 250x125x6/9");
            codeList.Add("HN 280x125x6/9");
            codeList.Add("HN 298x149x5.5/8");
            codeList.Add("HN 300x150x6.5/9");
            codeList.Add("HN 346x174x6/9");
            codeList.Add("HN 350x175x7/11");
            codeList.Add("HN 400x150x8/13");
            codeList.Add("HN 396x199x7/11");
            codeList.Add("HN 400x200x8/13");
            codeList.Add("HN 450x150x9/14");
            codeList.Add("HN 446x199x8/12");
            codeList.Add("HN 450x200x9/14");
            codeList.Add("HN 500x150x10/16");
            codeList.Add("HN 496x199x9/14");
            codeList.Add("HN 500x200x10/16");
            codeList.Add("HN 506x201x11/19");
            codeList.Add("HN 596x199x10/15");
            codeList.Add("HN 600x200x11/17");
            codeList.Add("HN 606x201x12/20");
            codeList.Add("HN 692x300x13/20");
            codeList.Add("HN 700x300x13/24");
            codeList.Add("HN 792x300x14/22");
            codeList.Add("HN 800x300x14/26");
            codeList.Add("HN 890x299x15/23");
            codeList.Add("HN 900x300x16/28");
            codeList.Add("HN 912x302x18/34");

            // HM series, 12 entries, bringing the returned list to 67 codes in total.
            codeList.Add("HM 148x100x6/9");
            codeList.Add("HM 194x150x6/9");
            codeList.Add("HM 244x175x7/11");
            codeList.Add("HM 294x200x8/12");
            codeList.Add("HM 340x250x9/14");
            codeList.Add("HM 390x300x10/16");
            codeList.Add("HM 440x300x11/18");
            codeList.Add("HM 482x300x11/15");
            codeList.Add("HM 488x300x11/18");
            codeList.Add("HM 582x300x12/17");
            codeList.Add("HM 588x300x12/20");
            codeList.Add("HM 594x302x14/23");

            return codeList;
        }

        /// <summary>
        /// I 형강
        /// </summary>
        /// <returns></returns>
        public List<String> GetIsteelList()
        {
            List<String> codeList = new List<string>();

            // From depth 200 upward, each first number appears two or three times, with entries
            // differing in the second and third numbers. For example, 320 appears with 130, 132
            // and 134.
            codeList.Add("I 100x68x4.5/7.6");
            codeList.Add("I 126x74x5/8.4");
            codeList.Add("I 140x80x5.5/9.1");
            codeList.Add("I 160x88x6/9.9");
            codeList.Add("I 180x94x6.5/10.7");
            codeList.Add("I 200x100x7/11.4");
            codeList.Add("I 200x102x9/11.4");
            codeList.Add("I 220x110x7.5/12.3");
            codeList.Add("I 220x112x9.5/12.3");
            codeList.Add("I 250x116x8/13");
            codeList.Add("I 250x118x10/13");
            codeList.Add("I 280x122x8.5/13.7");
            codeList.Add("I 280x124x10.5/13.7");
            codeList.Add("I 320x130x9.5/15");
            codeList.Add("I 320x132x11.5/15");
            codeList.Add("I 320x134x13.5/15");
            codeList.Add("I 360x136x10/15.8");
            codeList.Add("I 360x138x12/15.8");
            codeList.Add("I 360x140x14/15.8");
            codeList.Add("I 400x142x10.5/16.5");
            codeList.Add("I 400x144x12.5/16.5");
            codeList.Add("I 400x146x14.5/16.5");
            codeList.Add("I 450x150x11.5/18");
            codeList.Add("I 450x152x13.5/18");
            codeList.Add("I 450x154x15.5/18");
            codeList.Add("I 500x158x12/20");
            codeList.Add("I 500x160x14/20");
            codeList.Add("I 500x162x16/20");
            codeList.Add("I 560x166x12.5/21");
            codeList.Add("I 560x168x14.5/21");
            codeList.Add("I 560x170x16.5/21");
            codeList.Add("I 630x176x13/22");
            codeList.Add("I 630x178x15/22");
            codeList.Add("I 630x180x17/22");

            return codeList;
        }

        /// <summary>
        /// C형 채널
        /// </summary>
        /// <returns></returns>
        public List<String> GetCsteelList()
        {
            // Returns 30 C codes, built fresh on each call and kept in the order added.
            List<String> codeList = new List<string>();

            // First numbers 140 to 220 each appear twice and 250 to 400 three times. The smaller
            // ones (50, 63, 80, 100, 126) appear once.
            codeList.Add("C 50x37x4.5/7");
            codeList.Add("C 63x40x4.8/7.5");
            codeList.Add("C 80x43x5/8");
            codeList.Add("C 100x48x5.3/8.5");
            codeList.Add("C 126x53x5.5/9");
            codeList.Add("C 140x58x6/9.5");
            codeList.Add("C 140x60x8/9.5");
            codeList.Add("C 160x63x6.5/10");
            codeList.Add("C 160x65x8.5/10");
            codeList.Add("C 180x68x7/10.5");
            codeList.Add("C 180x70x9/10.5");
            codeList.Add("C 200x73x7/11");
            codeList.Add("C 200x75x9/11");
            codeList.Add("C 220x77x7/11.5");
            codeList.Add("C 220x79x9/11.5");
            codeList.Add("C 250x78x7/12");
            codeList.Add("C 250x80x9/12");
            codeList.Add("C 250x82x11/12");
            codeList.Add("C 280x82x7.5/12.5");
            codeList.Add("C 280x84x9.5/12.5");
            codeList.Add("C 280x86x11.5/12.5");
            codeList.Add("C 320x88x8/14");
            codeList.Add("C 320x90x10/14");
            codeList.Add("C 320x92x12/14");
            codeList.Add("C 360x96x9/16");
            codeList.Add("C 360x98x11/16");
            codeList.Add("C 360x100x13/16");
            codeList.Add("C 400x100x10.5/18");
            codeList.Add("C 400x102x12.5/18");
            codeList.Add("C 400x104x14.5/18");
            
            return codeList;
        }

        /// <summary>
        /// L형강
        /// </summary>
        /// <returns></returns>
        public List<String> GetLsteelList()
        {
            // Returns 148 L codes: 83 with two 'x'-separated numbers, followed by 65 with three.
            List<String> codeList = new List<string>();

            // Two-number codes: "L 20x3" and "L 20x4" share the first number and differ only in
            // the second, so splitting on 'x' yields two numeric fields for this block.
            codeList.Add("L 20x3");
            codeList.Add("L 20x4");
            codeList.Add("L 25x3");
            codeList.Add("L 25x4");
            codeList.Add("L 30x3");
            codeList.Add("L 30x4");
            codeList.Add("L 36x3");
            codeList.Add("L 36x4");
            codeList.Add("L 36x5");
            codeList.Add("L 40x3");
            codeList.Add("L 40x4");
            codeList.Add("L 40x5");
            codeList.Add("L 45x3");
            codeList.Add("L 45x4");
            codeList.Add("L 45x5");
            codeList.Add("L 45x6");
            codeList.Add("L 50x3");
            codeList.Add("L 50x4");
            codeList.Add("L 50x5");
            codeList.Add("L 50x6");
            codeList.Add("L 56x3");
            codeList.Add("L 56x4");
            codeList.Add("L 56x5");
            codeList.Add("L 56x6");
            codeList.Add("L 63x4");
            codeList.Add("L 63x5");
            codeList.Add("L 63x6");
            codeList.Add("L 63x8");
            codeList.Add("L 63x10");
            codeList.Add("L 70x4");
            codeList.Add("L 70x5");
            codeList.Add("L 70x6");
            codeList.Add("L 70x7");
            codeList.Add("L 70x8");
            codeList.Add("L 70x9");
            codeList.Add("L 75x5");
            codeList.Add("L 75x6");
            codeList.Add("L 75x7");
            codeList.Add("L 75x8");
            codeList.Add("L 75x10");
            codeList.Add("L 80x5");
            codeList.Add("L 80x6");
            codeList.Add("L 80x7");
            codeList.Add("L 80x8");
            codeList.Add("L 80x10");
            codeList.Add("L 90x6");
            codeList.Add("L 90x7");
            codeList.Add("L 90x8");
            codeList.Add("L 90x10");
            codeList.Add("L 90x12");
            codeList.Add("L 100x6");
            codeList.Add("L 100x7");
            codeList.Add("L 100x8");
            codeList.Add("L 100x10");
            codeList.Add("L 100x12");
            codeList.Add("L 100x14");
            codeList.Add("L 100x16");
            codeList.Add("L 110x7");
            codeList.Add("L 110x8");
            codeList.Add("L 110x10");
            codeList.Add("L 110x12");
            codeList.Add("L 110x14");
            codeList.Add("L 125x8");
            codeList.Add("L 125x10");
            codeList.Add("L 125x12");
            codeList.Add("L 125x14");
            codeList.Add("L 140x10");
            codeList.Add("L 140x12");
            codeList.Add("L 140x14");
            codeList.Add("L 140x16");
            codeList.Add("L 160x10");
            codeList.Add("L 160x12");
            codeList.Add("L 160x14");
            codeList.Add("L 160x16");
            codeList.Add("L 180x10");
            codeList.Add("L 180x12");
            codeList.Add("L 180x14");
            codeList.Add("L 180x16");
            codeList.Add("L 200x14");
            codeList.Add("L 200x16");
            codeList.Add("L 200x18");
            codeList.Add("L 200x20");
            codeList.Add("L 200x24");
            
            // Three-number codes start here, so code that reads L entries must accept both two and
            // three 'x'-separated fields. "L 100x63x6" and "L 100x80x6" show that the middle
            // number alone can separate otherwise matching entries.
            codeList.Add("L 25x16x3");
            codeList.Add("L 25x16x4");
            codeList.Add("L 32x20x3");
            codeList.Add("L 32x20x4");
            codeList.Add("L 40x25x3");
            codeList.Add("L 40x25x4");
            codeList.Add("L 45x28x3");
            codeList.Add("L 45x28x4");
            codeList.Add("L 50x32x3");
            codeList.Add("L 50x32x4");
            codeList.Add("L 56x36x3");
            codeList.Add("L 56x36x4");
            codeList.Add("L 56x36x5");
            codeList.Add("L 63x40x4");
            codeList.Add("L 63x40x5");
            codeList.Add("L 63x40x6");
            codeList.Add("L 63x40x7");
            codeList.Add("L 70x45x4");
            codeList.Add("L 70x45x5");
            codeList.Add("L 70x45x6");
            codeList.Add("L 70x45x7");
            codeList.Add("L 75x50x5");
            codeList.Add("L 75x50x6");
            codeList.Add("L 75x50x8");
            codeList.Add("L 75x50x10");
            codeList.Add("L 80x50x5");
            codeList.Add("L 80x50x6");
            codeList.Add("L 80x50x7");
            codeList.Add("L 80x50x8");
            codeList.Add("L 90x56x5");
            codeList.Add("L 90x56x6");
            codeList.Add("L 90x56x7");
            codeList.Add("L 90x56x8");
            codeList.Add("L 100x63x6");
            codeList.Add("L 100x63x7");
            codeList.Add("L 100x63x8");
            codeList.Add("L 100x63x10");
            codeList.Add("L 100x80x6");
            codeList.Add("L 100x80x7");
            codeList.Add("L 100x80x8");
            codeList.Add("L 100x80x10");
            codeList.Add("L 110x70x6");
            codeList.Add("L 110x70x7");
            codeList.Add("L 110x70x8");
            codeList.Add("L 110x70x10");
            codeList.Add("L 125x80x7");
            codeList.Add("L 125x80x8");
            codeList.Add("L 125x80x10");
            codeList.Add("L 125x80x12");
            codeList.Add("L 140x90x8");
            codeList.Add("L 140x90x10");
            codeList.Add("L 140x90x12");
            codeList.Add("L 140x90x14");
            codeList.Add("L 160x100x10");
            codeList.Add("L 160x100x12");
            codeList.Add("L 160x100x14");
            codeList.Add("L 160x100x16");
            codeList.Add("L 180x110x10");
            codeList.Add("L 180x110x12");
            codeList.Add("L 180x110x14");
            codeList.Add("L 180x110x16");
            codeList.Add("L 200x125x12");
            codeList.Add("L 200x125x14");
            codeList.Add("L 200x125x16");
            codeList.Add("L 200x125x18");

            return codeList;
        }
    }
}
