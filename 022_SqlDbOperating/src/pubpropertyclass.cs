/*
 * Plain data holder with an integer pid and string name and value, with no Id field.
 */
namespace SqlDbOperating
{
  public  class pubpropertyclass
    {
        public int pid;
        public string name;
        public string value;
    }
}
