/*
 * Plain data holder pairing two integers, graphytype and value, without validation or behavior.
 */
namespace SqlDbOperating
{
   public class pub_cpt_graphy_param
    {
        public int graphytype;
        public int value;
    }
}
