// Writes, where QuickTimePlayer's inline call stands, the QuickTime OBJECT tag that Internet
// Explorer needs: the same settings that RenderForAlt writes into an EMBED tag for other browsers.
function CreateIEMOV(id, url, width, height, colour, autoplay, loop, cache, hidden, hideMenu) {
    var html = '<object id="' + id + '" classid="clsid:02BF25D5-8C17-4B23-BC80-D3488ABDDC6B"'
        + ' codebase="http://www.apple.com/qtactivex/qtplugin.cab"'
        + ' width="' + width + '" height="' + height + '">'
        + '<param name="src" value="' + url + '">';
    if (colour != '')
        html += '<param name="bgcolor" value="' + colour + '">';
    html += '<param name="autoplay" value="' + autoplay + '">'
        + '<param name="loop" value="' + loop + '">'
        + '<param name="cache" value="' + cache + '">'
        + '<param name="kioskmode" value="' + hideMenu + '">';
    if (hidden)
        html += '<param name="hidden" value="true">';
    document.write(html + '</object>');
}
