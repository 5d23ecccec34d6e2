// Moves focus to the next phone field once the current one is full.
var autotabLength;
function TabNext(field, direction, length, next) {
    if (direction == 'down') {
        autotabLength = field.value.length;
    } else if (next && field.value.length >= length && autotabLength < length) {
        next.focus();
    }
}
