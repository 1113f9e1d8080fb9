// The lookup list of a text field. As the user types, it asks the page's GetRequestUrl(fieldId, word) for the
// address of the matches (a field for which it answers nothing has no lookup), fetches them (a JSON array of
// {code, name}) and lists them under the field. A pick, by click or by the arrow keys and Enter, writes the name
// into the field and the code into the last hidden input that follows the field; a hidden input just before that
// one takes the name. Typing clears both. The handlers sit on the document, so they outlive partial postbacks.
(function ($) {
    var list = $('<ul class="listbox"></ul>'), field = null, timer = null;

    function partners(input) {
        return $(input).nextAll('input[type=hidden]').slice(-2);
    }

    function hide() {
        list.hide().empty();
        field = null;
    }

    function pick(li) {
        var hidden = partners(field);
        $(field).val(li.data('name'));
        hidden.last().val(li.data('code'));
        if (hidden.length > 1) hidden.first().val(li.data('name'));
        hide();
    }

    function show(input, items) {
        if (!items.length) { hide(); return; }
        list.empty();
        $.each(items, function (i, item) {
            $('<li></li>').text(item.name).data(item).appendTo(list);
        });
        field = input;
        var at = $(input).offset();
        list.appendTo(document.body).css({ left: at.left, top: at.top + $(input).outerHeight(), minWidth: $(input).outerWidth() }).show();
        list.children().first().addClass('selected');
    }

    $(document).on('input', 'input[type=text]', function () {
        var input = this, word = $.trim(this.value);
        var url = typeof GetRequestUrl === 'function' ? GetRequestUrl(this.id, word) : '';
        if (!url) return;
        partners(this).val('');
        clearTimeout(timer);
        if (!word) { hide(); return; }
        timer = setTimeout(function () {
            $.getJSON(url, function (items) {
                if ($.trim(input.value) === word && document.activeElement === input) show(input, items);
            });
        }, 200);
    });

    $(document).on('keydown', 'input[type=text]', function (e) {
        if (this !== field) return;
        var items = list.children(), at = items.index(items.filter('.selected'));
        if (e.which === 38 || e.which === 40) {
            items.removeClass('selected').eq((at + (e.which === 40 ? 1 : -1) + items.length) % items.length).addClass('selected');
            return false;
        }
        if (e.which === 13) { pick(items.eq(at)); return false; }
        if (e.which === 27) { hide(); return false; }
    });

    $(document).on('mousedown', '.listbox li', function () {
        pick($(this));
        return false;
    });

    $(document).on('focusout', 'input[type=text]', function () {
        if (this === field) hide();
    });
})(jQuery);
