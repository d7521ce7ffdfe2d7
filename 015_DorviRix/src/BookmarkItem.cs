using System;

namespace DorviRix
{
  //紀錄 Cookie Bookmark 的項目
  public class BookmarkItem
  {
    //項目名稱
    public String Category = String.Empty;
    //項目連結
    public String URL = String.Empty;
    //Bookmark行數
    private int _SerNo = int.MinValue;
    public int SerNo { get { return _SerNo; } }
  }
}
