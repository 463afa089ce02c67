<%@ Control %>
<div id="divAlert" role="alert" title="Click to close" onclick="this.style.display='none';"
    style="display:none;position:fixed;top:10px;right:20px;z-index:100;padding:10px 16px;border-radius:3px;font-size:14px;cursor:pointer;"></div>
<script type="text/javascript">
    // Shows a message at the top of the page: type is Info, Warning or Error.
    function ShowError(type, message) {
        var box = document.getElementById('divAlert');
        var colours = { Info: '#d8efd4', Warning: '#fcefc7', Error: '#f6d3d3' };
        box.style.background = colours[type] || colours.Error;
        box.setAttribute('data-type', type);
        box.textContent = message;
        box.style.display = 'block';
    }
</script>
